' Builds an XML export request for the register named by RegisterNameAsPerSelection, with one
' Yes/No column switch per checkbox, then reads the reply from
' GlobalVariable1.Response_TallyRequest. The reply is cleaned of encoded line breaks and quotes
' and parsed. Its ENVELOPE children are gathered into one list per element name, and the lists
' fill DGV_Display row by row. The grid is then copied through the clipboard into a new worksheet
' after the active sheet, and that sheet is formatted. GetNewXMLFile and the cleanup at the end
' share the temporary file pfFolderPath\WINCER\T_CAAT\test_Db.XML, which is the fallback when the
' reply will not parse directly.
Imports System.Xml
Imports System.IO
Imports System.Xml.XPath
Imports System.Collections
Imports System.Text
Imports Microsoft.Office.Interop.Excel

Public Class Frm_ContraRegisters
    Private Sub Frm_ContraRegisters_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' Runs the whole export in one handler. Each early exit calls EndProgressBar first, so the
    ''' progress bar never outlives a failed or empty run.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Try


            Call GlobalVariable1.STartProgressBar()

            Dim Str_Output As String = Nothing


            ' Cleared so a request from an earlier click cannot be reused. If neither radio button
            ' is checked, it is still Nothing when Response_TallyRequest is read below.
            GlobalVariable1.RequestXML = Nothing

            Dim PartyAddress As String = Nothing
            Dim VoucherType As String = Nothing
            Dim VoucherNumber As String = Nothing
            Dim VoucherReferenceNo As String = Nothing
            Dim PartyTaxRegNo As String = Nothing
            Dim PAN As String = Nothing
            Dim CSTNumber As String = Nothing
            Dim ServiceTaxRegNo As String = Nothing
            Dim ExRegNo As String = Nothing
            Dim VoucherNarration As String = Nothing
            Dim QuantityDetails As String = Nothing
            Dim Alternateunits As String = Nothing
            Dim RateDetails As String = Nothing
            Dim ItemValue As String = Nothing


            ' Each checkbox becomes the literal text Yes or No. That text is spliced unquoted
            ' after the colon of the matching SET directive in the request.
            If Chk_PartyAddr.Checked = True Then
                PartyAddress = "Yes"
            Else
                PartyAddress = "No"
            End If


            If Chk_VoucherType.Checked = True Then
                VoucherType = "Yes"
            Else
                VoucherType = "No"
            End If

            If Chk_VoucherNumber.Checked = True Then
                VoucherNumber = "Yes"
            Else
                VoucherNumber = "No"
            End If

            If Chk_VchRefNo.Checked = True Then
                VoucherReferenceNo = "Yes"
            Else
                VoucherReferenceNo = "No"
            End If


            If Chk_PartyTaxRegNo.Checked = True Then
                PartyTaxRegNo = "Yes"
            Else
                PartyTaxRegNo = "No"
            End If



            If Chk_PAN.Checked = True Then
                PAN = "Yes"
            Else
                PAN = "No"
            End If


            If Chk_CSTNumber.Checked = True Then
                CSTNumber = "Yes"
            Else
                CSTNumber = "No"
            End If

            If Chk_ServiceTaxRegNo.Checked = True Then
                ServiceTaxRegNo = "Yes"
            Else
                ServiceTaxRegNo = "No"
            End If


            If Chk_ExRegNo.Checked = True Then
                ExRegNo = "Yes"
            Else
                ExRegNo = "No"
            End If


            If Chk_VoucherNarration.Checked = True Then
                VoucherNarration = "Yes"
            Else
                VoucherNarration = "No"
            End If

            If Chk_QuantityDetails.Checked = True Then
                QuantityDetails = "Yes"
            Else
                QuantityDetails = "No"
            End If
            If Chk_Alternateunits.Checked = True Then
                Alternateunits = "Yes"
            Else
                Alternateunits = "No"
            End If

            If Chk_RateDetails.Checked = True Then
                RateDetails = "Yes"
            Else
                RateDetails = "No"
            End If


            If Chk_ItemValue.Checked = True Then
                ItemValue = "Yes"
            Else
                ItemValue = "No"
            End If

            Try
                ' The Details and Summary requests are identical except for ExplodeFlag, which is
                ' "Yes" for Details and "No" for Summary.
                If Rb_Details.Checked = True Then

                    ' RegisterNameAsPerSelection goes in twice, as the ID text and inside the
                    ' double-quoted REPORT NAME attribute. It is inserted as is, so its value has
                    ' to be valid in both places.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>" & RegisterNameAsPerSelection & "</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""" & RegisterNameAsPerSelection & """ ISMODIFY=""Yes""><ADD> SET: ColumnarDayBook :""Yes""</ADD><ADD> SET: COLREGWithPartyAddress :" & PartyAddress & "</ADD><ADD> SET: COLREGWithVchType :" & VoucherType & "</ADD><ADD> SET: COLREGWithVchNo :" & VoucherNumber & "</ADD><ADD> SET: COLREGWithVchRef :" & VoucherReferenceNo & "</ADD><ADD> SET: COLREGWithSTNo :" & PartyTaxRegNo & "</ADD><ADD> SET: COLREGWithServiceTaxNo :" & ServiceTaxRegNo & "</ADD><ADD> SET: COLREGWithPANNo :" & PAN & "</ADD><ADD> SET: COLREGWithCSTNo :" & CSTNumber & "</ADD><ADD> SET: COLREGWithExciseRegNo :" & ExRegNo & "</ADD><ADD> SET: COLREGWithNarr :" & VoucherNarration & "</ADD><ADD> SET: COLREGWithQty :" & QuantityDetails & "</ADD><ADD> SET: COLREGWithAltUnit :" & Alternateunits & "</ADD><ADD> SET: COLREGWithRate :" & RateDetails & "</ADD><ADD> SET: COLREGWithAmount :" & ItemValue & "</ADD><ADD> SET: ExplodeFlag :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"


                ElseIf Rb_Summary.Checked = True Then

                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>" & RegisterNameAsPerSelection & "</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""" & RegisterNameAsPerSelection & """ ISMODIFY=""Yes""><ADD> SET: ColumnarDayBook :""Yes""</ADD><ADD> SET: COLREGWithPartyAddress :" & PartyAddress & "</ADD><ADD> SET: COLREGWithVchType :" & VoucherType & "</ADD><ADD> SET: COLREGWithVchNo :" & VoucherNumber & "</ADD><ADD> SET: COLREGWithVchRef :" & VoucherReferenceNo & "</ADD><ADD> SET: COLREGWithSTNo :" & PartyTaxRegNo & "</ADD><ADD> SET: COLREGWithServiceTaxNo :" & ServiceTaxRegNo & "</ADD><ADD> SET: COLREGWithPANNo :" & PAN & "</ADD><ADD> SET: COLREGWithCSTNo :" & CSTNumber & "</ADD><ADD> SET: COLREGWithExciseRegNo :" & ExRegNo & "</ADD><ADD> SET: COLREGWithNarr :" & VoucherNarration & "</ADD><ADD> SET: COLREGWithQty :" & QuantityDetails & "</ADD><ADD> SET: COLREGWithAltUnit :" & Alternateunits & "</ADD><ADD> SET: COLREGWithRate :" & RateDetails & "</ADD><ADD> SET: COLREGWithAmount :" & ItemValue & "</ADD><ADD> SET: ExplodeFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                End If

                Str_Output = Nothing

                ' This reply is the only input to everything that follows. The grid and the sheet
                ' are built solely from what it contains.
                Str_Output = GlobalVariable1.Response_TallyRequest
                Try
                    ' Every question mark is removed, including any that belong to real values. If
                    ' the reply is Nothing, Replace throws, the empty Catch swallows it, and the
                    ' Nothing check further down ends the run.
                    Str_Output = Str_Output.Replace("?", "")
                Catch ex As Exception

                End Try


            Catch ex As Exception
                ' Any exception while building the request or reading the reply ends up here. The
                ' user sees the connection error text with the exception message, and nothing is
                ' written to the workbook.
                Call GlobalVariable1.EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message.ToString, "" & "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Dim Str_Sentence As String

            ' Encoded CR/LF pairs, lone CR or LF and &quot; are removed before parsing. Line
            ' breaks inside narrations or addresses therefore disappear, and quotes inside values
            ' are dropped.
            Const REGEX_PATTERN As String = "&#13;&#10;|&#10;|&#13;|&quot;"


            ' VB string equality treats Nothing and "" as equal, so both a missing reply and an
            ' empty one leave silently, with no message.
            If Str_Output = Nothing Then
                Call GlobalVariable1.EndProgressBar()
                Exit Sub
            End If
            Try
                Dim inputText As String = Str_Output

                ' The compiled regex is rebuilt on every click. The pair &#13;&#10; is listed
                ' first so it is removed as one match. If Replace throws, Str_Output keeps the
                ' unstripped reply.
                Dim objRegex As New System.Text.RegularExpressions.Regex(REGEX_PATTERN _
                                                               , System.Text.RegularExpressions.RegexOptions.Compiled)
                Dim ary As String = objRegex.Replace(inputText, "")

                Str_Sentence = ary
                Str_Output = Str_Sentence

            Catch ex As Exception

            End Try

            Try
                Dim XmlDoc As XmlDocument = New XmlDocument
                Try
                    ' The first attempt parses the cleaned reply straight from memory. Only when
                    ' that throws is the reply rewritten to disk without its UDF: lines and loaded
                    ' from there.
                    XmlDoc.Load(New StringReader(Str_Output))
                Catch ex As Exception
                    GetNewXMLFile(Str_Output)
                    ' This loads the file GetNewXMLFile just wrote. If that write failed silently
                    ' or the file still does not parse, the exception reaches the outer Catch and
                    ' its message is shown.
                    XmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try


                ' The absolute path /ENVELOPE can only match the document root. The loop therefore
                ' runs once when the root is ENVELOPE and not at all otherwise.
                Dim Enveloper As XmlNodeList = XmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                ' Cleared first so that a second click on the same form does not append to the
                ' rows of the first.
                DGV_Display.Rows.Clear()

                For Each vouchers As XmlNode In Enveloper

                    ' DBCDATE and DBCPARTY are read under DBCFIXED, while every other field is a
                    ' direct child of ENVELOPE. Each list keeps document order, and rows are
                    ' matched purely by index: the n-th date is shown with the n-th entry of every
                    ' other list.
                    Dim DBCFIXED_DBCDATE As XmlNodeList = vouchers.SelectNodes("DBCFIXED/DBCDATE")
                    Dim Strdate As String = Nothing
                    Dim ArryDate As New ArrayList
                    For Each DBCFIXED_DBCDATE_1 As XmlNode In DBCFIXED_DBCDATE
                        Try

                            Strdate = DBCFIXED_DBCDATE_1.InnerText
                            ArryDate.Add(Strdate)
                        Catch ex As Exception

                        End Try
                    Next

                    ' Same collecting pattern as the dates. Every field below repeats it, with its
                    ' own list.
                    Dim DBCFIXED_Party As XmlNodeList = vouchers.SelectNodes("DBCFIXED/DBCPARTY")
                    Dim StrParty As String = Nothing
                    Dim ArryParty As New ArrayList
                    For Each DBCFIXED_DBCPARTY_1 As XmlNode In DBCFIXED_Party
                        Try

                            StrParty = DBCFIXED_DBCPARTY_1.InnerText
                            ArryParty.Add(StrParty)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim PartyAddress_1 As XmlNodeList = vouchers.SelectNodes("DBCPARTYADDRESS")
                    Dim StrPartyadd As String = Nothing
                    Dim ArryPartyAdd As New ArrayList
                    For Each DBCPARTYADDRESS_1 As XmlNode In PartyAddress_1
                        Try

                            StrPartyadd = DBCPARTYADDRESS_1.InnerText
                            ArryPartyAdd.Add(StrPartyadd)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim VchType_1 As XmlNodeList = vouchers.SelectNodes("DBCVCHTYPE")
                    Dim StrType As String = Nothing
                    Dim ArryType As New ArrayList
                    For Each DBCVCHTYPE_1 As XmlNode In VchType_1
                        Try

                            StrType = DBCVCHTYPE_1.InnerText
                            ArryType.Add(StrType)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim VchNo_1 As XmlNodeList = vouchers.SelectNodes("DBCVCHNO")
                    Dim StrNo As String = Nothing
                    Dim ArryNo As New ArrayList
                    For Each DBCVCHNO_1 As XmlNode In VchNo_1
                        Try

                            StrNo = DBCVCHNO_1.InnerText
                            ArryNo.Add(StrNo)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim VchRef_1 As XmlNodeList = vouchers.SelectNodes("DBCVCHREF")
                    Dim StrRef As String = Nothing
                    Dim ArryRef As New ArrayList
                    For Each DBCVCHREF_1 As XmlNode In VchRef_1
                        Try

                            StrRef = DBCVCHREF_1.InnerText
                            ArryRef.Add(StrRef)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DBCSTNO_1 As XmlNodeList = vouchers.SelectNodes("DBCSTNO")
                    Dim StrSTNo As String = Nothing
                    Dim ArrySTNo As New ArrayList
                    For Each DBCSTNO_11 As XmlNode In DBCSTNO_1
                        Try

                            StrSTNo = DBCSTNO_11.InnerText
                            ArrySTNo.Add(StrSTNo)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DBCSERVICETAXNO_1 As XmlNodeList = vouchers.SelectNodes("DBCSERVICETAXNO")
                    Dim StrServicTaxNo As String = Nothing
                    Dim ArryServicTaxNo As New ArrayList
                    For Each DBCSERVICETAXNO_11 As XmlNode In DBCSERVICETAXNO_1
                        Try

                            StrServicTaxNo = DBCSERVICETAXNO_11.InnerText
                            ArryServicTaxNo.Add(StrServicTaxNo)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DBCEXCISEREGNO_1 As XmlNodeList = vouchers.SelectNodes("DBCEXCISEREGNO")
                    Dim StrExcRegNo As String = Nothing
                    Dim ArryExcRegNo As New ArrayList
                    For Each DBCEXCISEREGNO_11 As XmlNode In DBCEXCISEREGNO_1
                        Try

                            StrExcRegNo = DBCEXCISEREGNO_11.InnerText
                            ArryExcRegNo.Add(StrExcRegNo)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DBCPANNO_1 As XmlNodeList = vouchers.SelectNodes("DBCPANNO")
                    Dim StrPANNo As String = Nothing
                    Dim ArryPANNo As New ArrayList
                    For Each DBCPANNO_11 As XmlNode In DBCPANNO_1
                        Try

                            StrPANNo = DBCPANNO_11.InnerText
                            ArryPANNo.Add(StrPANNo)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DBCCSTNO_1 As XmlNodeList = vouchers.SelectNodes("DBCCSTNO")
                    Dim StrCSTNo As String = Nothing
                    Dim ArryCSTNo As New ArrayList
                    For Each DBCCSTNO_11 As XmlNode In DBCCSTNO_1
                        Try

                            StrCSTNo = DBCCSTNO_11.InnerText
                            ArryCSTNo.Add(StrCSTNo)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DBCNARR_1 As XmlNodeList = vouchers.SelectNodes("DBCNARR")
                    Dim StrNarr As String = Nothing
                    Dim ArryNarr As New ArrayList
                    For Each DBCNARR_11 As XmlNode In DBCNARR_1
                        Try

                            StrNarr = DBCNARR_11.InnerText
                            ArryNarr.Add(StrNarr)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DBCQTY_1 As XmlNodeList = vouchers.SelectNodes("DBCQTY")
                    Dim StrQty As String = Nothing
                    Dim ArryQty As New ArrayList
                    For Each DBCQTY_11 As XmlNode In DBCQTY_1
                        Try

                            StrQty = DBCQTY_11.InnerText
                            ArryQty.Add(StrQty)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DBCALTUNITS_1 As XmlNodeList = vouchers.SelectNodes("DBCALTUNITS")
                    Dim StrAltUnits As String = Nothing
                    Dim ArryAltUnits As New ArrayList
                    For Each DBCALTUNITS_11 As XmlNode In DBCALTUNITS_1
                        Try

                            StrAltUnits = DBCALTUNITS_11.InnerText
                            ArryAltUnits.Add(StrAltUnits)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DBCRATE_1 As XmlNodeList = vouchers.SelectNodes("DBCRATE")
                    Dim StrRate As String = Nothing
                    Dim ArryRate As New ArrayList
                    For Each DBCRATE_11 As XmlNode In DBCRATE_1
                        Try

                            StrRate = DBCRATE_11.InnerText
                            ArryRate.Add(StrRate)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DBCAMOUNT_1 As XmlNodeList = vouchers.SelectNodes("DBCAMOUNT")
                    Dim StrAMOUNT As String = Nothing
                    Dim ArryAMOUNT As New ArrayList
                    For Each DBCAMOUNT_11 As XmlNode In DBCAMOUNT_1
                        Try

                            StrAMOUNT = DBCAMOUNT_11.InnerText
                            ArryAMOUNT.Add(StrAMOUNT)
                        Catch ex As Exception

                        End Try
                    Next

                    ' DBCGROSSAMT and DBCLEDAMT are collected whatever the checkboxes say. The
                    ' request has no switch for either of them.
                    Dim DBCGROSSAMT_1 As XmlNodeList = vouchers.SelectNodes("DBCGROSSAMT")
                    Dim StrGROSSAMT As String = Nothing
                    Dim ArryGROSSAMT As New ArrayList
                    For Each DBCGROSSAMT_11 As XmlNode In DBCGROSSAMT_1
                        Try

                            StrGROSSAMT = DBCGROSSAMT_11.InnerText
                            ArryGROSSAMT.Add(StrGROSSAMT)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DBCLedamt_1 As XmlNodeList = vouchers.SelectNodes("DBCLEDAMT")
                    Dim Strledgers As String = Nothing
                    Dim ArryLedgers As New ArrayList
                    For Each DBCLEDAMT_11 As XmlNode In DBCLedamt_1
                        Try

                            Strledgers = DBCLEDAMT_11.InnerText
                            ArryLedgers.Add(Strledgers)
                        Catch ex As Exception

                        End Try
                    Next


                    ' The number of rows comes only from the DBCDATE count. Example: with 3 dates
                    ' and 2 narrations, three rows are added. Reading ArryNarr(2) throws and is
                    ' swallowed, so the third narration cell stays empty. Entries beyond the date
                    ' count are never shown.
                    Dim st As Integer = DBCFIXED_DBCDATE.Count - 1
                    For i As Integer = 0 To st

                        DGV_Display.Rows.Add()

                        Try
                            ' Cell indexes 0 to 17 fix the column order. DGV_Display needs at
                            ' least 18 columns in this order, because its header texts later
                            ' become the sheet headers.
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = ArryDate(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ArryParty(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = ArryPartyAdd(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = ArryType(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = ArryNo(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ArryRef(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = ArrySTNo(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = ArryServicTaxNo(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = ArryExcRegNo(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = ArryPANNo(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = ArryCSTNo(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(11).Value = ArryNarr(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(12).Value = ArryQty(i)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(13).Value = ArryAltUnits(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(14).Value = ArryRate(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(15).Value = ArryAMOUNT(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(16).Value = ArryGROSSAMT(i)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(17).Value = ArryLedgers(i)
                        Catch ex As Exception

                        End Try


                    Next


                Next


                ' GFName gets the register's short name plus a Details or Summary suffix. It is
                ' used below as the requested worksheet name.
                If Rb_Details.Checked = True Then
                    GlobalVariable1.GFName = RegisterShtName & "RegCol_Details"
                ElseIf Rb_Summary.Checked = True Then
                    GlobalVariable1.GFName = RegisterShtName & "RegCol_Summary"
                End If


            Catch ex As Exception
                Call GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message.ToString, "" & "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try

            ' Zero rows means the reply had no DBCDATE under DBCFIXED, or the root was not
            ' ENVELOPE. The run stops before any sheet is added.
            If DGV_Display.RowCount = 0 Then
                Call GlobalVariable1.EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "" & "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Dim ObjNewExpWs As Object
            ' The new sheet is added after the currently active sheet, and the later code relies
            ' on it becoming the active sheet. Every later ActiveSheet call addresses this new
            ' sheet.
            ObjNewExpWs = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim Str_SheetName As String
            Str_SheetName = GlobalVariable1.GFName
            Try
                ' The name returned by ListOfSheetNames is applied as the tab name. If either step
                ' throws, the sheet keeps the default name Excel gave it and the export goes on.
                Str_SheetName = ListOfSheetNames(Str_SheetName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = Str_SheetName
            Catch ex As Exception

            End Try
            ' Row 1 receives the grid's header texts, one per grid column, so the sheet columns
            ' follow the grid's column order.
            For ColumnHeader As Integer = 0 To DGV_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColumnHeader + 1) = DGV_Display.Columns(ColumnHeader).HeaderText.ToString
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Headers are left out of the copy because row 1 is already written. The selected
                ' cells come back as tab-separated Unicode text, which replaces whatever was on
                ' the clipboard.
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display.SelectAll()
                Dim dataObj As DataObject = DGV_Display.GetClipboardContent()
                Dim s = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(s, TextDataFormat.UnicodeText)

                ' + binds tighter than &, so RowCount + 1 is added before concatenation. Example:
                ' 5 grid rows give an end row of 6, since the data starts on row 2.
                ' ConvertToLetter supplies the last column's letter.
                .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, misValue).Select()
                .Paste()
                ' The clipboard is emptied after the paste, so the copied grid text does not stay
                ' on it.
                Clipboard.Clear()
            End With

            ' Only this local reference is released. The later statements reach the same sheet
            ' again through ActiveSheet.
            Call releaseObject1(xlWorkSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit


            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            ' Row 2 has to be selected at the moment FreezePanes is set. The freeze then falls
            ' above it, keeping the header row in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit


            ' The loop counter is declared As Object, so it is late-bound. Any column that autofit
            ' made wider than 80 is capped at 80 with wrapping turned on. Example: a narration
            ' column autofitted to 120 becomes 80 wide and wraps.
            For colCount As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, colCount + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colCount + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, colCount + 1).select
            Next



            Try
                ' A2:AN2 spans columns A to AN, which is 40 columns and covers all 18 grid
                ' columns. Their entire columns are left-aligned. Errors are swallowed so
                ' formatting cannot abort the export.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:AN2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            Try
                ' This runs after the header row was centered above. The header row therefore ends
                ' up left-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try


            Call GlobalVariable1.EndProgressBar()

            'To delete XML file after completion of export
            Try
                ' The temporary file is deleted only on this successful path. After an early exit
                ' it stays on disk until the next GetNewXMLFile call deletes it.
                If (System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")) Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' Close does not end this method. The ScreenUpdating and DisplayAlerts lines after it
            ' still run.
            Me.Close()

            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.displayalerts = True

        Catch ex As Exception
            ' ScreenUpdating and DisplayAlerts are restored here as well, so Excel is not left
            ' with them switched off after a failure. EndProgressBar is called both before and
            ' after the message.
            Call GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.displayalerts = True
            MessageBox.Show(ex.Message.ToString, "" & "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Call GlobalVariable1.EndProgressBar()
        End Try
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Close()
    End Sub
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click

    End Sub
    ''' <summary>
    ''' The select-all box drives all 14 column checkboxes. Clearing it clears every box, including
    ''' ones the user ticked one by one.
    ''' </summary>
    Private Sub Chk_SelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_SelectAll.CheckedChanged

        If Chk_SelectAll.Checked = True Then
            Chk_PartyAddr.Checked = True
            Chk_VoucherType.Checked = True
            Chk_VoucherNumber.Checked = True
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
    ''' <summary>
    ''' Deletes each column of the active sheet whose only non-empty cell is its row-1 header. It
    ''' walks from right to left, so a deletion shifts only columns that were already checked.
    ''' Example: if column 12 of 18 holds only a header, it goes, and columns 13 to 18 have already
    ''' been visited.
    ''' </summary>
    Private Sub EmpCol()
        Try

            Dim ColCount As Long
            ' The column count is taken from UsedRange. It matches the last used column only when
            ' the used range starts at column A.
            ColCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count       ''Used to find last used column

            Dim wsFunc As Microsoft.Office.Interop.Excel.WorksheetFunction
            wsFunc = Globals.ThisAddIn.Application.WorksheetFunction

            Dim i As Long
            For i = ColCount To 1 Step -1
                ' CountA equal to 1, together with a non-empty row-1 cell, means the header is the
                ' column's only content.
                If wsFunc.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(i)) = 1 Then
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).value IsNot Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete
                    End If
                End If
            Next

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Maps the two-digit strings "01" to "12" to three-letter month abbreviations. Any other input
    ''' is returned unchanged, including "1" without its leading zero, or Nothing.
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
    ''' Writes a copy of the reply to the temporary file with every line containing an opening or
    ''' closing UDF: tag removed. Any existing file is deleted first, so a failed write cannot leave
    ''' an older copy behind for the caller to load.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                'Delete XML file
                If (System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")) Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' vbCrLf is listed before its parts, so a CR LF pair separates two lines instead of
            ' producing an extra empty one. Only literal line breaks remain here, because the
            ' encoded ones were already stripped.
            Dim myStrings() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)

            Dim myList As New List(Of String)(myStrings)

            ' The list is walked backwards so that RemoveAt does not shift items that are still to
            ' be checked. A matching line is removed whole, including any other text on the same
            ' line.
            For index As Integer = myList.Count - 1 To 0 Step -1
                If myList(index).ToString.Contains("<UDF:") Or myList(index).ToString.Contains("</UDF:") Then
                    myList.RemoveAt(index)
                End If
            Next

            ' WriteAllLines ends every kept line with a line break. Any failure is swallowed, and
            ' the caller then fails when it tries to load the file.
            System.IO.File.WriteAllLines(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML", myList)

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' ReleaseComObject frees the runtime wrapper's hold on the COM object. Setting obj to Nothing
    ''' clears only this ByVal copy, not the caller's variable. GC.Collect in Finally runs whether
    ''' or not the release threw.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            Try
                System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
                obj = Nothing
            Catch ex As Exception
                obj = Nothing
            End Try
        Finally
            GC.Collect()
        End Try
    End Sub
  
End Class
