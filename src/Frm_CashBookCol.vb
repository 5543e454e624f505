' Builds an XML export request for a columnar cash ledger voucher report, reads the reply, turns
' it into grid rows and copies those rows onto a new worksheet in the active Excel workbook.
' cmdOK_Click drives the whole path. The sixteen column checkboxes and the Details/Summary radio
' buttons become Yes/No settings in GlobalVariable1.RequestXML. The reply is then read from
' GlobalVariable1.Response_TallyRequest, cleaned, parsed into per-tag lists and laid out in
' DGV_Display, which is the source for a clipboard paste into Excel. GetNewXMLFile provides a
' fallback parse through a temporary file under GlobalVariable1.pfFolderPath, and cmdOK_Click
' deletes that file after a successful export.
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' The form keeps its state in its controls. The checkboxes and radio buttons are read only when OK
''' is pressed, and DGV_Display is both the on-screen result and the staging area for the worksheet
''' paste.
''' </summary>
Public Class Frm_CashBookCol

    Private Sub Frm_CashBookCol_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Runs the whole export in one pass: Yes/No flags from the checkboxes, the request XML, reply
    ''' cleanup, the XML parse into DGV_Display, then a paste into a new worksheet and sheet
    ''' formatting. Every early exit calls GlobalVariable1.EndProgressBar first, so the
    ''' STartProgressBar call at the top is matched on each path. The worksheet steps have no Try of
    ''' their own, so their errors fall to the outer Catch.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            GlobalVariable1.STartProgressBar()
            Dim ResponseStr As String = Nothing
            ' RequestXML is cleared before it is rebuilt. When neither Rb_Details nor Rb_Summary
            ' is checked, no request from an earlier run is left in place, and it stays Nothing.
            GlobalVariable1.RequestXML = Nothing
            Dim Show_PartyAddrSO As String = Nothing
            Dim Show_VoucherTypeSO As String = Nothing
            Dim Show_VoucherNumberSO As String = Nothing
            Dim Show_ExciseInvoiceNumberSO As String = Nothing
            Dim Show_ExciseBookNameSO As String = Nothing
            Dim Chk_VchRefNoSO As String = Nothing
            Dim Chk_PartyTaxRegNoSO As String = Nothing
            Dim Chk_PANSO As String = Nothing
            Dim Chk_CSTNumberSO As String = Nothing
            Dim Chk_ServiceTaxRegNoSO As String = Nothing
            Dim Chk_ExRegNoSO As String = Nothing
            Dim Chk_VoucherNarrationSO As String = Nothing
            Dim Chk_QuantityDetailsSO As String = Nothing
            Dim Chk_AlternateunitsSO As String = Nothing
            Dim Chk_RateDetailsSO As String = Nothing
            Dim Chk_ItemValueSO As String = Nothing
            ' Each of the sixteen checkboxes becomes the literal text Yes or No, which is spliced
            ' unquoted after the colon of its SET line in the request. For example, with Chk_PAN
            ' ticked the request carries "SET: COLREGWithPANNo :Yes".
            If Chk_PartyAddr.Checked = True Then
                Show_PartyAddrSO = "Yes"
            Else
                Show_PartyAddrSO = "No"
            End If
            If Chk_VoucherType.Checked = True Then
                Show_VoucherTypeSO = "Yes"
            Else
                Show_VoucherTypeSO = "No"
            End If
            If Chk_VoucherNumber.Checked = True Then
                Show_VoucherNumberSO = "Yes"
            Else
                Show_VoucherNumberSO = "No"
            End If
            If Chk_ExciseInvoiceNo.Checked = True Then
                Show_ExciseInvoiceNumberSO = "Yes"
            Else
                Show_ExciseInvoiceNumberSO = "No"
            End If
            If Chk_ExciseBookName.Checked = True Then
                Show_ExciseBookNameSO = "Yes"
            Else
                Show_ExciseBookNameSO = "No"
            End If
            If Chk_VchRefNo.Checked = True Then
                Chk_VchRefNoSO = "Yes"
            Else
                Chk_VchRefNoSO = "No"
            End If
            If Chk_PartyTaxRegNo.Checked = True Then
                Chk_PartyTaxRegNoSO = "Yes"
            Else
                Chk_PartyTaxRegNoSO = "No"
            End If
            If Chk_PAN.Checked = True Then
                Chk_PANSO = "Yes"
            Else
                Chk_PANSO = "No"
            End If
            If Chk_CSTNumber.Checked = True Then
                Chk_CSTNumberSO = "Yes"
            Else
                Chk_CSTNumberSO = "No"
            End If
            If Chk_ServiceTaxRegNo.Checked = True Then
                Chk_ServiceTaxRegNoSO = "Yes"
            Else
                Chk_ServiceTaxRegNoSO = "No"
            End If
            If Chk_ExRegNo.Checked = True Then
                Chk_ExRegNoSO = "Yes"
            Else
                Chk_ExRegNoSO = "No"
            End If
            If Chk_VoucherNarration.Checked = True Then
                Chk_VoucherNarrationSO = "Yes"
            Else
                Chk_VoucherNarrationSO = "No"
            End If
            If Chk_QuantityDetails.Checked = True Then
                Chk_QuantityDetailsSO = "Yes"
            Else
                Chk_QuantityDetailsSO = "No"
            End If
            If Chk_Alternateunits.Checked = True Then
                Chk_AlternateunitsSO = "Yes"
            Else
                Chk_AlternateunitsSO = "No"
            End If
            If Chk_RateDetails.Checked = True Then
                Chk_RateDetailsSO = "Yes"
            Else
                Chk_RateDetailsSO = "No"
            End If
            If Chk_ItemValue.Checked = True Then
                Chk_ItemValueSO = "Yes"
            Else
                Chk_ItemValueSO = "No"
            End If

            Try

                ' Details and Summary send the same report request with the same sixteen column
                ' settings; the only difference is ExplodeFlag, which is Yes here. ColumnarDayBook
                ' and ExplodeFlag carry their Yes/No in double quotes, while the column flags
                ' carry theirs without quotes.
                If Rb_Details.Checked Then
                    GlobalVariable1.RequestXML = "<ENVELOPE>" & _
                                             "<HEADER>" & _
                                             "<VERSION>1</VERSION>" & _
                                             "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                                             "<TYPE>Data</TYPE>" & _
                                             "<ID>Cash Ledger Vouchers</ID>" & _
                                             "</HEADER>" & _
                                             "<BODY>" & _
                                             "<DESC>" & _
                                             "<STATICVARIABLES>" & _
                                             "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                                             "</STATICVARIABLES>" & _
                                             "<TDL>" & _
                                             "<TDLMESSAGE>" & _
                                             "<REPORT NAME=""Cash Ledger Vouchers"" ISMODIFY=""Yes"">" & _
                                             "<ADD> SET: ColumnarDayBook :""Yes""</ADD>" & _
                                             "<ADD> SET: COLREGWithPartyAddress :" & Show_PartyAddrSO & "</ADD>" & _
                                             "<ADD> SET: COLREGWithVchType :" & Show_VoucherTypeSO & "</ADD>" & _
                                             "<ADD> SET: COLREGWithVchNo :" & Show_VoucherNumberSO & "</ADD>" & _
                                             "<ADD> SET: COLREGWithBookSlNo :" & Show_ExciseInvoiceNumberSO & "</ADD>" & _
                                             "<ADD> SET: COLREGWithBookName :" & Show_ExciseBookNameSO & "</ADD>" & _
                                             "<ADD> SET: COLREGWithVchRef :" & Chk_VchRefNoSO & "</ADD>" & _
                                             "<ADD> SET: COLREGWithSTNo :" & Chk_PartyTaxRegNoSO & "</ADD>" & _
                                             "<ADD> SET: COLREGWithServiceTaxNo :" & Chk_ServiceTaxRegNoSO & "</ADD>" & _
                                             "<ADD> SET: COLREGWithPANNo :" & Chk_PANSO & "</ADD>" & _
                                             "<ADD> SET: COLREGWithCSTNo :" & Chk_CSTNumberSO & "</ADD>" & _
                                             "<ADD> SET: COLREGWithExciseRegNo :" & Chk_ExRegNoSO & "</ADD>" & _
                                             "<ADD> SET: COLREGWithNarr :" & Chk_VoucherNarrationSO & "</ADD>" & _
                                             "<ADD> SET: COLREGWithQty :" & Chk_QuantityDetailsSO & "</ADD>" & _
                                             "<ADD> SET: COLREGWithAltUnit :" & Chk_AlternateunitsSO & "</ADD>" & _
                                             "<ADD> SET: COLREGWithRate :" & Chk_RateDetailsSO & "</ADD>" & _
                                             "<ADD> SET: COLREGWithAmount :" & Chk_ItemValueSO & "</ADD>" & _
                                             "<ADD> SET: ExplodeFlag :""Yes""</ADD>" & _
                                             "</REPORT>" & _
                                             "</TDLMESSAGE>" & _
                                             "</TDL>" & _
                                             "</DESC>" & _
                                             "</BODY>" & _
                                             "</ENVELOPE>"
                ElseIf Rb_Summary.Checked Then
                    ' The Summary request is identical to the Details one except that ExplodeFlag
                    ' is No. A change to any column flag has to be made in both strings, or the
                    ' two modes will ask for different columns.
                    GlobalVariable1.RequestXML = "<ENVELOPE>" & _
                                             "<HEADER>" & _
                                             "<VERSION>1</VERSION>" & _
                                             "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                                             "<TYPE>Data</TYPE>" & _
                                             "<ID>Cash Ledger Vouchers</ID>" & _
                                             "</HEADER>" & _
                                             "<BODY>" & _
                                             "<DESC>" & _
                                             "<STATICVARIABLES>" & _
                                             "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                                             "</STATICVARIABLES>" & _
                                             "<TDL>" & _
                                             "<TDLMESSAGE>" & _
                                             "<REPORT NAME=""Cash Ledger Vouchers"" ISMODIFY=""Yes"">" & _
                                             "<ADD> SET: ColumnarDayBook :""Yes""</ADD>" & _
                                             "<ADD> SET: COLREGWithPartyAddress :" & Show_PartyAddrSO & "</ADD>" & _
                                             "<ADD> SET: COLREGWithVchType :" & Show_VoucherTypeSO & "</ADD>" & _
                                             "<ADD> SET: COLREGWithVchNo :" & Show_VoucherNumberSO & "</ADD>" & _
                                             "<ADD> SET: COLREGWithBookSlNo :" & Show_ExciseInvoiceNumberSO & "</ADD>" & _
                                             "<ADD> SET: COLREGWithBookName :" & Show_ExciseBookNameSO & "</ADD>" & _
                                             "<ADD> SET: COLREGWithVchRef :" & Chk_VchRefNoSO & "</ADD>" & _
                                             "<ADD> SET: COLREGWithSTNo :" & Chk_PartyTaxRegNoSO & "</ADD>" & _
                                             "<ADD> SET: COLREGWithServiceTaxNo :" & Chk_ServiceTaxRegNoSO & "</ADD>" & _
                                             "<ADD> SET: COLREGWithPANNo :" & Chk_PANSO & "</ADD>" & _
                                             "<ADD> SET: COLREGWithCSTNo :" & Chk_CSTNumberSO & "</ADD>" & _
                                             "<ADD> SET: COLREGWithExciseRegNo :" & Chk_ExRegNoSO & "</ADD>" & _
                                             "<ADD> SET: COLREGWithNarr :" & Chk_VoucherNarrationSO & "</ADD>" & _
                                             "<ADD> SET: COLREGWithQty :" & Chk_QuantityDetailsSO & "</ADD>" & _
                                             "<ADD> SET: COLREGWithAltUnit :" & Chk_AlternateunitsSO & "</ADD>" & _
                                             "<ADD> SET: COLREGWithRate :" & Chk_RateDetailsSO & "</ADD>" & _
                                             "<ADD> SET: COLREGWithAmount :" & Chk_ItemValueSO & "</ADD>" & _
                                             "<ADD> SET: ExplodeFlag :""No""</ADD>" & _
                                             "</REPORT>" & _
                                             "</TDLMESSAGE>" & _
                                             "</TDL>" & _
                                             "</DESC>" & _
                                             "</BODY>" & _
                                             "</ENVELOPE>"
                End If

                ' The reply is taken from GlobalVariable1.Response_TallyRequest only after
                ' RequestXML has been assigned above. Any exception raised while reading it lands
                ' in the Catch below, which reports it as a connection error and leaves the
                ' method.
                ResponseStr = Nothing
                ResponseStr = GlobalVariable1.Response_TallyRequest
                Try
                    ' Removes every question mark from the reply before parsing, so "A?B" becomes
                    ' "AB". If the reply is Nothing, Replace throws, the empty Catch swallows the
                    ' error, and the Nothing check further down ends the run.
                    ResponseStr = ResponseStr.Replace("?", "")

                Catch ex As Exception

                End Try
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            ' With no reply text there is nothing to show. The progress bar is stopped and the
            ' method returns without a message, unlike the connection-error path above.
            If ResponseStr = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If

            Try
                Dim str = ResponseStr
                ' Encoded carriage returns, line feeds and quotes are removed as raw text before
                ' parsing, so they never reach the cell values. For example "Line1&#13;&#10;Line2"
                ' becomes "Line1Line2". The pair comes first in the pattern so it is removed as
                ' one match.
                Dim regex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result As String = regex.Replace(str, "")
                ResponseStr = result

            Catch ex As Exception

            End Try

            Try
                Dim MyXmlDoc As XmlDocument
                MyXmlDoc = New XmlDocument
                Dim MyXmlNodeSelect As XmlNodeList
                Dim MyXmlNode As XmlNode
                Try
                    ' The first attempt parses the reply straight from memory. If the XML is
                    ' rejected, GetNewXMLFile writes a copy with the UDF-tag lines removed, and
                    ' that file is loaded instead from the same path the success path later
                    ' deletes. If this second load also fails, the exception reaches the Catch at
                    ' the end of this block and its message is shown.
                    MyXmlDoc.Load(New IO.StringReader(ResponseStr))
                Catch ex As Exception
                    GetNewXMLFile(ResponseStr)
                    MyXmlDoc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try


                ' The absolute path /ENVELOPE matches only the document's root element, and only
                ' when that root is named ENVELOPE, so the loop below runs at most once. A reply
                ' with any other root produces no rows and ends at the No Records message.
                MyXmlNodeSelect = MyXmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                ' The rows are cleared before filling, so a second click on OK replaces the
                ' previous result instead of appending to it.
                DGV_Display.Rows.Clear()
                For Each MyXmlNode In MyXmlNodeSelect
                    ' DbCDataFixed
                    Dim Colhead As XmlNodeList = MyXmlNode.SelectNodes("DBCFIXED/DBCDATE")
                    Dim DBCDTXT As String = Nothing
                    Dim DBCDATE As New System.Collections.ArrayList

                    ' Each matched node adds one string, so position N in the list is the Nth
                    ' DBCDATE element. The other lists are built the same way and are joined to
                    ' the dates only by that position.
                    For Each mxe As XmlNode In Colhead
                        Try
                            DBCDTXT = mxe.InnerText
                            DBCDATE.Add(DBCDTXT)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim Colhead_Particulars As XmlNodeList = MyXmlNode.SelectNodes("DBCFIXED/DBCPARTY")
                    Dim DBCP_Particulars As String = Nothing
                    Dim DBCPARTY As New System.Collections.ArrayList

                    For Each mxe As XmlNode In Colhead_Particulars
                        Try
                            DBCP_Particulars = mxe.InnerText
                            DBCPARTY.Add(DBCP_Particulars)
                        Catch ex As Exception

                        End Try
                    Next

                    ' DBCPARTYADDRESS, like every tag after it, is searched relative to ENVELOPE
                    ' itself and not under DBCFIXED, so matching elements nested deeper are not
                    ' picked up.
                    Dim DbCParticularsAddress As XmlNodeList = MyXmlNode.SelectNodes("DBCPARTYADDRESS")
                    Dim DBCADDRESS As String = Nothing
                    Dim DBCPARTYADDRESS As New System.Collections.ArrayList

                    For Each mxe As XmlNode In DbCParticularsAddress
                        Try
                            DBCADDRESS = mxe.InnerText
                            DBCPARTYADDRESS.Add(DBCADDRESS)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DbCParticularsVchType As XmlNodeList = MyXmlNode.SelectNodes("DBCVCHTYPE")
                    Dim DBCVCHTYPE As String = Nothing
                    Dim DBCVCHTYPE_Array As New System.Collections.ArrayList

                    For Each mxe As XmlNode In DbCParticularsVchType
                        Try
                            DBCVCHTYPE = mxe.InnerText
                            DBCVCHTYPE_Array.Add(DBCVCHTYPE)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DbCParticularsVchNo As XmlNodeList = MyXmlNode.SelectNodes("DBCVCHNO")
                    Dim DBCVCHNO As String = Nothing
                    Dim DBCVCHNO_Array As New System.Collections.ArrayList

                    For Each mxe As XmlNode In DbCParticularsVchNo
                        Try
                            DBCVCHNO = mxe.InnerText
                            DBCVCHNO_Array.Add(DBCVCHNO)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DbCParticularsBookName As XmlNodeList = MyXmlNode.SelectNodes("DBCBOOKNAME")
                    Dim DBCBOOKNAME As String = Nothing
                    Dim DBCBOOKNAME_Array As New System.Collections.ArrayList

                    For Each mxe As XmlNode In DbCParticularsBookName
                        Try
                            DBCBOOKNAME = mxe.InnerText
                            DBCBOOKNAME_Array.Add(DBCBOOKNAME)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DbCParticularsBookSlNo As XmlNodeList = MyXmlNode.SelectNodes("DBCBOOKSLNO")
                    Dim DBCBOOKSLNO As String = Nothing
                    Dim DBCBOOKSLNO_Array As New System.Collections.ArrayList

                    For Each mxe As XmlNode In DbCParticularsBookSlNo
                        Try
                            DBCBOOKSLNO = mxe.InnerText
                            DBCBOOKSLNO_Array.Add(DBCBOOKSLNO)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DbCParticularsVchSlNo As XmlNodeList = MyXmlNode.SelectNodes("DBCVCHREF")
                    Dim DBCVCHREF As String = Nothing
                    Dim DBCVCHREF_Array As New System.Collections.ArrayList

                    For Each mxe As XmlNode In DbCParticularsVchSlNo
                        Try
                            DBCVCHREF = mxe.InnerText
                            DBCVCHREF_Array.Add(DBCVCHREF)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim DbCParticularsSTNo As XmlNodeList = MyXmlNode.SelectNodes("DBCSTNO")
                    Dim DBCSTNO As String = Nothing
                    Dim DBCSTNO_Array As New System.Collections.ArrayList

                    For Each mxe As XmlNode In DbCParticularsSTNo
                        Try
                            DBCSTNO = mxe.InnerText
                            DBCSTNO_Array.Add(DBCSTNO)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DBCPARTICULARSSERVICETAXNO As XmlNodeList = MyXmlNode.SelectNodes("DBCSERVICETAXNO")
                    Dim DBCSERVICETAXNO As String = Nothing
                    Dim DBCSERVICETAXNO_Array As New System.Collections.ArrayList

                    For Each mxe As XmlNode In DBCPARTICULARSSERVICETAXNO
                        Try
                            DBCSERVICETAXNO = mxe.InnerText
                            DBCSERVICETAXNO_Array.Add(DBCSERVICETAXNO)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DbCParticularsExciseRegNo As XmlNodeList = MyXmlNode.SelectNodes("DBCEXCISEREGNO")
                    Dim DBCEXCISEREGNO As String = Nothing
                    Dim DBCEXCISEREGNO_Array As New System.Collections.ArrayList

                    For Each mxe As XmlNode In DbCParticularsExciseRegNo
                        Try
                            DBCEXCISEREGNO = mxe.InnerText
                            DBCEXCISEREGNO_Array.Add(DBCEXCISEREGNO)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DbCParticularsPANNO As XmlNodeList = MyXmlNode.SelectNodes("DBCPANNO")
                    Dim DBCPANNO As String = Nothing
                    Dim DBCPANNO_Array As New System.Collections.ArrayList

                    For Each mxe As XmlNode In DbCParticularsPANNO
                        Try
                            DBCPANNO = mxe.InnerText
                            DBCPANNO_Array.Add(DBCPANNO)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DbCParticularsCSTNO As XmlNodeList = MyXmlNode.SelectNodes("DBCCSTNO")
                    Dim DBCCSTNO As String = Nothing
                    Dim DBCCSTNO_Array As New System.Collections.ArrayList

                    For Each mxe As XmlNode In DbCParticularsCSTNO
                        Try
                            DBCCSTNO = mxe.InnerText
                            DBCCSTNO_Array.Add(DBCCSTNO)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DbCParticularsNarration As XmlNodeList = MyXmlNode.SelectNodes("DBCNARR")
                    Dim DBCNARR As String = Nothing
                    Dim DBCNARR_Array As New System.Collections.ArrayList

                    For Each mxe As XmlNode In DbCParticularsNarration
                        Try
                            DBCNARR = mxe.InnerText
                            DBCNARR_Array.Add(DBCNARR)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DbCParticularsQty As XmlNodeList = MyXmlNode.SelectNodes("DBCQTY")
                    Dim DBCQTY As String = Nothing
                    Dim DBCQTY_Array As New System.Collections.ArrayList

                    For Each mxe As XmlNode In DbCParticularsQty
                        Try
                            DBCQTY = mxe.InnerText
                            DBCQTY_Array.Add(DBCQTY)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DbCParticularsAlungits As XmlNodeList = MyXmlNode.SelectNodes("DBCALTUNITS")
                    Dim DBCALTUNITS As String = Nothing
                    Dim DBCALTUNITS_Array As New System.Collections.ArrayList

                    For Each mxe As XmlNode In DbCParticularsAlungits
                        Try
                            DBCALTUNITS = mxe.InnerText
                            DBCALTUNITS_Array.Add(DBCALTUNITS)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DbCParticularsRate As XmlNodeList = MyXmlNode.SelectNodes("DBCRATE")
                    Dim DBCRATE As String = Nothing
                    Dim DBCRATE_Array As New System.Collections.ArrayList

                    For Each mxe As XmlNode In DbCParticularsRate
                        Try
                            DBCRATE = mxe.InnerText
                            DBCRATE_Array.Add(DBCRATE)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DbCParticularsAmt As XmlNodeList = MyXmlNode.SelectNodes("DBCAMOUNT")
                    Dim DBCAMOUNT As String = Nothing
                    Dim DBCAMOUNT_Array As New System.Collections.ArrayList

                    For Each mxe As XmlNode In DbCParticularsAmt
                        Try
                            DBCAMOUNT = mxe.InnerText
                            DBCAMOUNT_Array.Add(DBCAMOUNT)
                        Catch ex As Exception

                        End Try
                    Next

                    ' DBCGROSSAMT and DBCLEDAMT have no checkbox and no SET line in the request.
                    ' They are read whenever present and always get grid columns 18 and 19.
                    Dim DbCParticularsGrossTotal As XmlNodeList = MyXmlNode.SelectNodes("DBCGROSSAMT")
                    Dim DBCGROSSAMT As String = Nothing
                    Dim DBCGROSSAMT_Array As New System.Collections.ArrayList

                    For Each mxe As XmlNode In DbCParticularsGrossTotal
                        Try
                            DBCGROSSAMT = mxe.InnerText
                            DBCGROSSAMT_Array.Add(DBCGROSSAMT)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DbCParticularsLedAmt As XmlNodeList = MyXmlNode.SelectNodes("DBCLEDAMT")
                    Dim DBCLEDAMT As String = Nothing
                    Dim DBCLEDAMT_Array As New System.Collections.ArrayList

                    For Each mxe As XmlNode In DbCParticularsLedAmt
                        Try
                            DBCLEDAMT = mxe.InnerText
                            DBCLEDAMT_Array.Add(DBCLEDAMT)
                        Catch ex As Exception

                        End Try
                    Next

                    ' Adds one grid row per DBCDATE, and row i takes the i-th entry of every list.
                    ' For example, with three dates and only two DBCVCHTYPE nodes, the third row's
                    ' voucher type cell stays blank: DBCVCHTYPE_Array(2) throws, and the per-cell
                    ' Catch ignores the error.
                    For i = 0 To Colhead.Count - 1
                        DGV_Display.Rows.Add()
                        Try
                            ' Each cell assignment has its own Try, so a short list blanks only
                            ' its own column and the rest of the row still fills. Cells 0 to 19
                            ' take DBCDATE, DBCPARTY, DBCPARTYADDRESS, DBCVCHTYPE, DBCVCHNO,
                            ' DBCBOOKNAME, DBCBOOKSLNO, DBCVCHREF, DBCSTNO, DBCSERVICETAXNO,
                            ' DBCEXCISEREGNO, DBCPANNO, DBCCSTNO, DBCNARR, DBCQTY, DBCALTUNITS,
                            ' DBCRATE, DBCAMOUNT, DBCGROSSAMT and DBCLEDAMT, in that order. The
                            ' grid's designed columns must follow the same order, because the
                            ' sheet headers are copied from them.
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = DBCDATE(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = DBCPARTY(i) ''customer name
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = DBCPARTYADDRESS(i) ''Party Address
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = DBCVCHTYPE_Array(i) ''Voucher Type
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = DBCVCHNO_Array(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = DBCBOOKNAME_Array(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = DBCBOOKSLNO_Array(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = DBCVCHREF_Array(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = DBCSTNO_Array(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = DBCSERVICETAXNO_Array(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = DBCEXCISEREGNO_Array(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(11).Value = DBCPANNO_Array(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(12).Value = DBCCSTNO_Array(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(13).Value = DBCNARR_Array(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(14).Value = DBCQTY_Array(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(15).Value = DBCALTUNITS_Array(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(16).Value = DBCRATE_Array(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(17).Value = DBCAMOUNT_Array(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(18).Value = DBCGROSSAMT_Array(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(19).Value = DBCLEDAMT_Array(i)
                        Catch ex As Exception

                        End Try

                    Next
                Next

                ' GFName records which mode produced the grid and is the key used below to look up
                ' the new sheet's name. If neither radio button is checked, GFName keeps whatever
                ' value it had before.
                If Rb_Details.Checked Then
                    GlobalVariable1.GFName = "CashBookCol_Details"
                ElseIf Rb_Summary.Checked Then
                    GlobalVariable1.GFName = "CashBookCol_Summary"
                End If

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                ' Any parse or grid error ends the run here and shows the exception text. No
                ' worksheet has been added yet, because the worksheet steps come after this block.
                MessageBox.Show(ex.Message(), "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End Try
            ' The grid is empty when the parse found no DBCDATE nodes or no ENVELOPE root. The
            ' user gets a message, and no worksheet is created.
            If DGV_Display.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' Worksheets.Add with only its second (After) argument inserts the new sheet directly
            ' after the active sheet, and Excel makes the new sheet active. From here on
            ' ActiveSheet and SheetNo_Details are the same sheet, which is why the formatting
            ' after releaseObject1 still reaches it through ActiveSheet.
            Dim SheetNo_Details = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim MySheetName As String
            MySheetName = GlobalVariable1.GFName
            Try
                ' GlobalVariable1.ListOfSheetNames is indexed by GFName. If the lookup or the
                ' rename fails, for example because the workbook already has a sheet with that
                ' name, the error is ignored and the sheet keeps the name Excel gave it.
                Dim SheetName = GlobalVariable1.ListOfSheetNames(MySheetName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetName
            Catch ex As Exception
            End Try
            ' Row 1 gets the grid's header texts column by column, so the sheet headers follow
            ' DGV_Display's column order.
            For mCol As Integer = 0 To DGV_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, mCol + 1) = DGV_Display.Columns.Item(mCol).HeaderText.ToString
            Next mCol

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").EntireRow.Font.Bold = True
            ' Headers are left out of the clipboard copy because row 1 was already written above.
            ' If they were included, the paste at A2 would repeat the header row.
            DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_Display.SelectAll()
            Dim dataObj As DataObject = DGV_Display.GetClipboardContent()
            ' GetClipboardContent yields the selected cells as tab-separated text, one line per
            ' grid row, and only its Unicode text form goes onto the system clipboard for the
            ' worksheet Paste to read. The clipboard is cleared afterwards, so anything the user
            ' had copied before is lost.
            Dim clipText As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(clipText, TextDataFormat.UnicodeText)
            ' Selects the paste target one row below the headers. The last column letter comes
            ' from GlobalVariable1.ConvertToLetter for the grid's column count, and the last row
            ' is RowCount + 1, so 50 grid rows end at row 51.
            SheetNo_Details.Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1).Select()
            SheetNo_Details.Paste()
            Clipboard.Clear()
            ' Releases the COM reference held by SheetNo_Details. The sheet itself stays in the
            ' workbook and is reached from here on only through ActiveSheet.
            releaseObject1(SheetNo_Details)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            ' Formatting runs in this order: autofit, top-left alignment of the used range, panes
            ' frozen under row 1, then the header row centered and bold. A second autofit runs
            ' after the header row has been restyled.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Selecting row 2 before setting FreezePanes puts the split above row 2, so the header
            ' row stays visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' Caps each used column at a width of 80 and turns on wrapping for the capped columns,
            ' so long text such as narration or addresses wraps instead of widening the column.
            ' Columns narrower than 80 keep their autofit width. Each column is selected in turn
            ' because its width is read and set through Selection.
            For u = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, u + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, u + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, u + 1).select()
            Next

            Try
                ' A2:AN2 spans forty columns, A to AN, which covers the twenty grid columns.
                ' Selecting their entire columns left-aligns all of them, including blank columns
                ' past the data.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:AN2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                ' This block runs last, so the header row ends up left-aligned even though it was
                ' centered earlier. Moving it above the centering steps would leave the headers
                ' centered.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            ' The temporary file is deleted only on this success path. If an earlier step fails,
            ' the file stays until the next GetNewXMLFile call deletes it before writing.
            GlobalVariable1.EndProgressBar()
            Try 'Delete File 
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            ' The form is closed first. ScreenUpdating and DisplayAlerts are then set to True, as
            ' they also are in the outer Catch.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            ' Errors from the worksheet steps end up here. By then a sheet may already have been
            ' added and partly filled, and it is left in the workbook.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            GlobalVariable1.EndProgressBar()
        End Try
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Deletes each used-range column whose only non-blank cell is its row-1 header. Columns are
    ''' visited from right to left, so deleting column k shifts only columns already checked; a
    ''' left-to-right scan would skip the column after each deletion. A column whose single value
    ''' sits below row 1 is kept, and any Excel error ends the scan silently.
    ''' </summary>
    Private Sub EmpCol()
        Try
            Dim CurrentColumn As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            For k As Long = CurrentColumn To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(k)) = 1 Then
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, k).value IsNot Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(k).EntireColumn.Delete()
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Maps an exact two-digit month string to its three-letter English abbreviation, from "01" to
    ''' "Jan" through "12" to "Dec". Any other text, such as "1", "001" or "13", falls through every
    ''' branch and is returned unchanged.
    ''' </summary>
    Private Function getMonthName(ByVal Num As String) As String
        Try
            If Num = "01" Then
                Return "Jan"
            ElseIf Num = "02" Then
                Return "Feb"
            ElseIf Num = "03" Then
                Return "Mar"
            ElseIf Num = "04" Then
                Return "Apr"
            ElseIf Num = "05" Then
                Return "May"
            ElseIf Num = "06" Then
                Return "Jun"
            ElseIf Num = "07" Then
                Return "Jul"
            ElseIf Num = "08" Then
                Return "Aug"
            ElseIf Num = "09" Then
                Return "Sep"
            ElseIf Num = "10" Then
                Return "Oct"
            ElseIf Num = "11" Then
                Return "Nov"
            ElseIf Num = "12" Then
                Return "Dec"
            End If
        Catch ex As Exception

        End Try
        Return Num
    End Function
    ''' <summary>
    ''' Writes the reply to the temporary file without any line that contains a &lt;UDF: or
    ''' &lt;/UDF: tag, giving cmdOK_Click a second document to load. Whole lines are dropped, so
    ''' other elements on the same line as a UDF tag go with it. Any failure here is swallowed, and
    ''' the caller's file load that follows then raises the error the user sees.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            ''To Store New XML File
            Try 'Delete File 
                ' A file left from an earlier run is deleted first. WriteAllLines creates or
                ' overwrites the file anyway, so a failed delete is ignored.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            ' vbCrLf is listed first among the separators, so a CR-LF pair is split as one line
            ' break instead of leaving an empty entry between CR and LF. For example, "a" CR LF
            ' "b" gives two lines, not three.
            Dim lines As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim linesList = New List(Of String)(lines)

            ' Walks the list backwards, so RemoveAt(i) shifts only entries already examined; a
            ' forward walk would skip the line after each removal. WriteAllLines then rejoins the
            ' kept lines with the system line ending.
            For i = linesList.Count - 1 To 0 Step -1
                If (linesList(i).Contains("<UDF:") Or linesList(i).Contains("</UDF:")) Then
                    linesList.RemoveAt(i)
                End If
            Next

            System.IO.File.WriteAllLines(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML", linesList)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' ReleaseComObject decrements the reference count of the runtime wrapper around a COM object
    ''' such as a worksheet. Setting obj to Nothing clears only this ByVal parameter, not the
    ''' caller's variable. GC.Collect runs in Finally, so collection is requested even when
    ''' ReleaseComObject throws, for example on an argument that is not a COM object.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Copies the master box's new state to the same sixteen checkboxes that cmdOK_Click reads. The
    ''' handler runs on Click, when Checked already holds the toggled value. Ticking or unticking
    ''' single boxes does not change Chk_SelectAll.
    ''' </summary>
    Private Sub Chk_SelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_SelectAll.Click
        If Chk_SelectAll.Checked = True Then
            Chk_PartyAddr.Checked = True
            Chk_VoucherType.Checked = True
            Chk_VoucherNumber.Checked = True
            Chk_ExciseInvoiceNo.Checked = True
            Chk_ExciseBookName.Checked = True
            Chk_VchRefNo.Checked = True
            Chk_PartyTaxRegNo.Checked = True
            Chk_PAN.Checked = True
            Chk_CSTNumber.Checked = True
            Chk_ServiceTaxRegNo.Checked = True
            Chk_ExRegNo.Checked = True
            Chk_VoucherNarration.Checked = True
            Chk_QuantityDetails.Checked = True
            Chk_Alternateunits.Checked = True
            Chk_RateDetails.Checked = True
            Chk_ItemValue.Checked = True
        Else
            Chk_PartyAddr.Checked = False
            Chk_VoucherType.Checked = False
            Chk_VoucherNumber.Checked = False
            Chk_ExciseInvoiceNo.Checked = False
            Chk_ExciseBookName.Checked = False
            Chk_VchRefNo.Checked = False
            Chk_PartyTaxRegNo.Checked = False
            Chk_PAN.Checked = False
            Chk_CSTNumber.Checked = False
            Chk_ServiceTaxRegNo.Checked = False
            Chk_ExRegNo.Checked = False
            Chk_VoucherNarration.Checked = False
            Chk_QuantityDetails.Checked = False
            Chk_Alternateunits.Checked = False
            Chk_RateDetails.Checked = False
            Chk_ItemValue.Checked = False
        End If
    End Sub
End Class
