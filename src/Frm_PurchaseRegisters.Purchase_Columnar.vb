' Fetches a purchase register response as XML, loads it into the form's DGV_Display grid, and
' exports the grid to a new worksheet in the active Excel workbook. Purchase_Columnar runs every
' step in order: it sets RequestXML from gReSecFld, calls Response_TallyRequest, strips characters
' that break parsing, and reads each element list under the root ENVELOPE into its own ArrayList.
' Entry i of every list becomes row i, and the count of DBCDATE nodes sets the number of rows. The
' grid is pasted through the clipboard under a header row, then formatted. Columns whose Chk_
' checkbox is cleared are removed, and the form then closes.
Imports System.ComponentModel
Imports System.Text
Imports System.IO
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.Data.OleDb
Imports WINCER_GRD
Imports WINCER_Tab.CustomTabControl
Imports Microsoft.Office.Interop
Imports WINCER_PF.PurchaseFlower
Imports System.Drawing.Printing.PaperSize
Imports System.Drawing.Printing
Imports System.Security.Permissions
Imports System.Security.AccessControl
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft
Imports Newtonsoft.Json.Linq
Imports Mixpanel
Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    'PURCHASE COLUMNAR DATA
#Region "OLD CODING"
    ''' <summary>
    ''' Takes no parameters and returns nothing; each outcome is a new worksheet, a message box, or
    ''' a silent stop. The early exits are a failed request, an empty response, a parse or fill
    ''' error, and an empty grid. Each of them ends the progress bar and returns before the restore
    ''' lines at the end. Errors in the later export steps reach the outer handler instead, which
    ''' shows the message and leaves the form open.
    ''' </summary>
    Public Sub Purchase_Columnar()
        Dim Response_Tally_Data As String = Nothing
        ' Holds the DBCDATE nodes of the current ENVELOPE. Its count, not the length of any other
        ' list, decides how many grid rows are added.
        Dim Columnar_XNode As XmlNodeList
        ' Row index used on every per-field ArrayList while the grid is filled.
        Dim srTemp_VAr1 As Integer
        Dim Regex_Result As String
        Dim RegEx_REplace As System.Text.RegularExpressions.Regex
        Dim string_xml As String
        Try
            ' The progress bar starts first, so every exit path below calls EndProgressBar before
            ' it returns.
            STartProgressBar()

            '############## GET XML FILE BASED ON THE REQUEST EITHER FROM PEYE() OR FROM XML STRING

            Response_Tally_Data = Nothing
            ' Cleared before the copy from gReSecFld, so RequestXML stays Nothing if that copy
            ' throws rather than keeping a value from an earlier run.
            RequestXML = Nothing

            Try
                Try
                    ' An error while reading gReSecFld is swallowed, and the request is still sent
                    ' with RequestXML left as Nothing.
                    RequestXML = gReSecFld
                Catch ex As Exception

                End Try

                Response_Tally_Data = Nothing

                '#### CALL HTTP GET BASED ON TALLY or REPORT SERVER
                Response_Tally_Data = Response_TallyRequest()

                Try
                    ' Every question mark is removed from the response text, including those
                    ' inside values. If the request returned Nothing, Replace throws and the catch
                    ' leaves the response as Nothing. The empty check further down then turns that
                    ' into a silent exit.
                    Response_Tally_Data = Response_Tally_Data.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' Only the request call can land here, since every other statement in this block
                ' has its own handler. The form stays open and nothing is written to the workbook.
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                ' HttpReplace runs again outside the connection block. As with the first call, a
                ' failure is ignored, so neither call can stop the export.
                HttpReplace()
            Catch ex As Exception

            End Try

            ' When a String is compared with Nothing in Visual Basic, Nothing counts as the empty
            ' string. So a Nothing response and an empty one both end the method here, with no
            ' message shown.
            If Response_Tally_Data = Nothing Then
                EndProgressBar()
                Exit Sub
            End If


            ''##########################################################################################################################
            '
            ''#############REPLACING STOP WORDS
            '' Replace special characters and strings.
            Try

                string_xml = Response_Tally_Data
                ' Encoded CR/LF pairs, single CR or LF, and &quot; are removed before parsing.
                ' Multi-line values become one line, and quoted text loses its quote marks.
                RegEx_REplace = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                ' For a value written as "Line1&#13;&#10;Line2" the result is "Line1Line2". No
                ' space is kept between the joined lines, so words at a break run together.
                Regex_Result = RegEx_REplace.Replace(string_xml, "")

                Response_Tally_Data = Regex_Result

            Catch ex As Exception

            End Try

            Try
                ' The character with code 5 is a control character that XML 1.0 does not allow in
                ' a document. Turning it into a space keeps XmlDocument.Load from rejecting the
                ' whole response because of it.
                Response_Tally_Data = Response_Tally_Data.Replace(ChrW(5), " ")
            Catch ex As Exception

            End Try
            ''##########################################################################################################################

            ''############### CHECK THE XML STRING CONTAINED IN FILE OF STRING
            Try
                ' This block covers both parsing and filling the grid. Any error in it that no
                ' inner handler catches ends the method in the handler at the block's end, before
                ' a worksheet is added.
                Dim Emp_Sal_Cat As XmlNodeList

                Dim oXmlDoc As New XmlDocument
                ' With no resolver, the document loads without fetching any external DTD or entity
                ' that the response may reference.
                oXmlDoc.XmlResolver = Nothing
                ''###########LOAD THE STOP WORDS REPLACED XML DOC INTO SIE XML DOCUMENT
                Try
                    ' The cleaned string is parsed in memory first. The file route is used only if
                    ' this parse throws.
                    oXmlDoc.Load(New StringReader(Response_Tally_Data))
                Catch ex As Exception
                    ' On failure, GetNewXMLFile is given the cleaned text, and then test_Db.XML
                    ' under pfFolderPath is loaded. If this second load also throws, the handler
                    ' at the end of the block shows the error and stops. The same file is deleted
                    ' near the end of the method.
                    Call GetNewXMLFile(Response_Tally_Data)
                    oXmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                ' The absolute path /ENVELOPE matches only the root element, and only if it is
                ' named ENVELOPE, so the loop below runs once or not at all. With any other root
                ' no rows are added, and the method ends with the no-records message unless the
                ' grid already held rows.
                Emp_Sal_Cat = oXmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                Dim Element3_ As XmlNodeList
                Dim Element4_Dcst As XmlNodeList
                Dim Element5_ As XmlNodeList
                Dim Element501_ As XmlNodeList
                Dim Element502_ As XmlNodeList
                Dim Element503_ As XmlNodeList

                Dim Element6_ As XmlNodeList
                Dim Element7_ As XmlNodeList
                Dim Element8_ As XmlNodeList
                Dim Element9_ As XmlNodeList
                Dim Vname_Str As String = Nothing
                Dim Masterid_Str As String = Nothing
                Dim Group_Str As String = Nothing
                Dim Dcst_Str As String = Nothing
                Dim Duedate_Str As String = Nothing
                Dim Overduedate_Str As String = Nothing
                Dim RecPdc_Str As String = Nothing
                Dim Gstin_Str As String = Nothing

                Dim Openbal_Str As String

                ' Zero-based index of the last row to add, computed from the DBCDATE count.
                Dim Column_Count As Integer
                Dim Vname_Arr, Masterid_Arr, Group_Arr, Dcst_Arr, Duedate_Arr, Overduedate_Arr, RecPdc_Arr, Gstin_Arr, Opnbal_Arr As ArrayList

                ' Each XPath in this loop is relative to ENVELOPE and picks, in document order,
                ' the children with one element name. The lists are joined only by position: row i
                ' combines the i-th DBCDATE, the i-th DBCPARTY, the i-th DBCPARTYNAME and so on.
                ' If one voucher lacks an element, that column's values move up by one for every
                ' later row.
                For Each ENVELOPE As XmlNode In Emp_Sal_Cat

                    ' DBCDATE and DBCPARTY are read from inside DBCFIXED. Every other field is a
                    ' direct child of ENVELOPE.
                    Columnar_XNode = ENVELOPE.SelectNodes("DBCFIXED/DBCDATE")


                    ' Reset for each ENVELOPE, so a carried-forward value cannot pass from one
                    ' envelope into the next.
                    Vname_Str = Nothing
                    Vname_Arr = New ArrayList
                    For Each Vname_XNode As XmlNode In Columnar_XNode
                        Try
                            ' An empty DBCDATE reuses the last non-empty one, so "1-Apr", "",
                            ' "2-Apr" become "1-Apr", "1-Apr", "2-Apr". If the very first node is
                            ' empty, Nothing is added and that cell stays blank.
                            If Vname_XNode.InnerText <> "" Then
                                Vname_Str = Vname_XNode.InnerText
                            Else
                                Result = Vname_XNode.InnerText
                                Result = Vname_Str
                            End If
                            ' An entry is added for every node, empty or not, so this list has one
                            ' entry per row.
                            Vname_Arr.Add(Vname_Str)
                        Catch ex As Exception

                        End Try
                    Next

                    ' DBCPARTY fills column 1. Unlike the date, an empty party stays an empty
                    ' string and does not take the previous party's value.
                    Element3_ = ENVELOPE.SelectNodes("DBCFIXED/DBCPARTY")

                    Masterid_Str = Nothing
                    Masterid_Arr = New ArrayList
                    For Each Masterid_XNode As XmlNode In Element3_
                        Try
                            Masterid_Str = Masterid_XNode.InnerText
                            Masterid_Arr.Add(Masterid_Str)

                        Catch ex As Exception

                        End Try
                    Next

                    ' Variable names do not track the element they read. The XPath string in each
                    ' SelectNodes call decides what each list holds and, through its position,
                    ' which grid column it fills. For example, Group_Arr holds DBCPARTYNAME and
                    ' fills column 2.
                    Element4_Dcst = ENVELOPE.SelectNodes("DBCPARTYNAME")
                    Group_Str = Nothing
                    Group_Arr = New ArrayList
                    For Each Group_XNode As XmlNode In Element4_Dcst
                        Try
                            Group_Str = Group_XNode.InnerText
                            Group_Arr.Add(Group_Str)
                        Catch ex As Exception

                        End Try
                    Next

                    ' DBCPARTYADDRESS text fills column 3 as received.
                    Element5_ = ENVELOPE.SelectNodes("DBCPARTYADDRESS")
                    Dcst_Str = Nothing
                    Dcst_Arr = New ArrayList
                    For Each Dcst_XNode As XmlNode In Element5_
                        Try
                            Dcst_Str = Dcst_XNode.InnerText
                            Dcst_Arr.Add(Dcst_Str)
                        Catch ex As Exception

                        End Try
                    Next

                    ' DBCVCHTYPE fills column 4.
                    Element501_ = ENVELOPE.SelectNodes("DBCVCHTYPE")
                    RecPdc_Str = Nothing
                    RecPdc_Arr = New ArrayList
                    For Each RecPdc_XNode As XmlNode In Element501_
                        Try
                            ' Voucher type follows the same carry-forward rule as the date: an
                            ' empty DBCVCHTYPE repeats the previous non-empty type.
                            If RecPdc_XNode.InnerText <> "" Then
                                RecPdc_Str = RecPdc_XNode.InnerText
                            Else
                                Result = RecPdc_XNode.InnerText
                                Result = RecPdc_Str
                            End If
                            RecPdc_Arr.Add(RecPdc_Str)
                        Catch ex As Exception

                        End Try
                    Next
                    ' DBCVCHNO fills column 5.
                    Element502_ = ENVELOPE.SelectNodes("DBCVCHNO")
                    Duedate_Str = Nothing
                    Duedate_Arr = New ArrayList
                    For Each Duedate_XNode As XmlNode In Element502_
                        Try
                            ' An empty DBCVCHNO repeats the last non-empty number. So a run of
                            ' nodes where only the first holds a number shows that number on every
                            ' one of those rows.
                            If Duedate_XNode.InnerText <> "" Then
                                Duedate_Str = Duedate_XNode.InnerText
                            Else
                                Result = Duedate_XNode.InnerText
                                Result = Duedate_Str
                            End If
                            Duedate_Arr.Add(Duedate_Str)
                        Catch ex As Exception

                        End Try
                    Next
                    ' DBCVCHREF fills column 6. Empty values are kept as empty strings and are not
                    ' carried forward.
                    Element503_ = ENVELOPE.SelectNodes("DBCVCHREF")
                    Overduedate_Str = Nothing
                    Overduedate_Arr = New ArrayList
                    For Each Overduedate_XNode As XmlNode In Element503_
                        Try
                            Overduedate_Str = Overduedate_XNode.InnerText
                            Overduedate_Arr.Add(Overduedate_Str)
                        Catch ex As Exception

                        End Try
                    Next

                    ' DBCGSTIN fills column 7 unchanged.
                    Element6_ = ENVELOPE.SelectNodes("DBCGSTIN")
                    Gstin_Str = Nothing
                    Gstin_Arr = New ArrayList
                    For Each Gstin_XNode As XmlNode In Element6_
                        Try
                            Gstin_Str = Gstin_XNode.InnerText
                            Gstin_Arr.Add(Gstin_Str)
                        Catch ex As Exception

                        End Try
                    Next
                    ' DBCSTNO, DBCSERVICETAXNO and DBCEXCISEREGNO fill columns 8, 9 and 10 in that
                    ' order, each unchanged.
                    Element7_ = ENVELOPE.SelectNodes("DBCSTNO")
                    ' These lists are declared inside the loop, so each ENVELOPE gets fresh ones.
                    ' The lists declared above the loop get the same effect by being reassigned
                    ' with New ArrayList on each pass.
                    Dim Stno_Str As String = Nothing
                    Dim Stno_Arr As ArrayList = New ArrayList
                    For Each Stno_XNode As XmlNode In Element7_
                        Try
                            Stno_Str = Stno_XNode.InnerText
                            Stno_Arr.Add(Stno_Str)
                        Catch ex As Exception

                        End Try
                    Next
                    Element8_ = ENVELOPE.SelectNodes("DBCSERVICETAXNO")
                    Dim Servicetaxno_Str As String = Nothing
                    Dim Servicetaxno_Arr As ArrayList = New ArrayList
                    For Each Servicetaxno_XNode As XmlNode In Element8_
                        Try
                            Servicetaxno_Str = Servicetaxno_XNode.InnerText
                            Servicetaxno_Arr.Add(Servicetaxno_Str)
                        Catch ex As Exception

                        End Try
                    Next
                    Element9_ = ENVELOPE.SelectNodes("DBCEXCISEREGNO")
                    Dim ecnum_Str As String = Nothing
                    Dim ecnum_Arr As ArrayList = New ArrayList
                    For Each ecnum_XNode As XmlNode In Element9_
                        Try
                            ecnum_Str = ecnum_XNode.InnerText
                            ecnum_Arr.Add(ecnum_Str)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim Element10_ As XmlNodeList
                    Dim Element11_ As XmlNodeList
                    Dim Element12_ As XmlNodeList
                    Dim Element13_ As XmlNodeList
                    Dim Element14_ As XmlNodeList
                    Dim Element15_ As XmlNodeList
                    Dim Element16_ As XmlNodeList
                    Dim Element17_ As XmlNodeList
                    Dim Element18_ As XmlNodeList
                    Dim Element19_ As XmlNodeList
                    Dim Element20_ As XmlNodeList

                    Dim Panno_Str As String = Nothing
                    Dim Cstno_Str As String = Nothing
                    Dim Narr_Str As String = Nothing
                    Dim INM_Str As String = Nothing
                    Dim qtyType_Str As String = Nothing
                    Dim rate_Str As String = Nothing
                    Dim oqt_Str As String = Nothing
                    Dim amount_Str As String = Nothing
                    Dim unit_Str As String = Nothing
                    Dim Despatch_Str As String = Nothing
                    Dim altamount_Str As String = Nothing

                    Dim Panno_Arr As ArrayList
                    Dim Cstno_Arr As ArrayList
                    Dim Narr_Arr As ArrayList
                    Dim INM_Arr As ArrayList
                    Dim qtyType_Arr As ArrayList
                    Dim rate_Arr As ArrayList
                    Dim oqt_Arr As ArrayList
                    Dim amount_Arr As ArrayList
                    Dim unit_Arr As ArrayList
                    Dim Despatch_Arr As ArrayList
                    Dim altamount_Arr As ArrayList
                    ' DBCPANNO, DBCCSTNO and DBCNARR fill columns 11, 12 and 13, each as raw
                    ' InnerText.
                    Element10_ = ENVELOPE.SelectNodes("DBCPANNO")
                    Panno_Str = Nothing
                    Panno_Arr = New ArrayList
                    For Each Panno_XNode As XmlNode In Element10_
                        Try
                            Panno_Str = Panno_XNode.InnerText
                            Panno_Arr.Add(Panno_Str)
                        Catch ex As Exception

                        End Try
                    Next
                    Element11_ = ENVELOPE.SelectNodes("DBCCSTNO")
                    Cstno_Str = Nothing
                    Cstno_Arr = New ArrayList
                    For Each Cstno_XNode As XmlNode In Element11_
                        Try
                            Cstno_Str = Cstno_XNode.InnerText
                            Cstno_Arr.Add(Cstno_Str)
                        Catch ex As Exception

                        End Try
                    Next
                    Element12_ = ENVELOPE.SelectNodes("DBCNARR")
                    Narr_Str = Nothing
                    Narr_Arr = New ArrayList
                    ' Narration arrives on one line, because encoded line breaks were removed from
                    ' the whole response before parsing.
                    For Each Narr_XNode As XmlNode In Element12_
                        Try
                            Narr_Str = Narr_XNode.InnerText
                            Narr_Arr.Add(Narr_Str)
                        Catch ex As Exception

                        End Try
                    Next


                    ' DBCORDERNODATE, DBCORDERTERMPYMT, DBCORDEROTHERREF and DBCORDERDELTERM fill
                    ' columns 14 to 17 in that order, whatever the variable names suggest.
                    Element13_ = ENVELOPE.SelectNodes("DBCORDERNODATE")
                    INM_Str = Nothing
                    INM_Arr = New ArrayList
                    For Each INM_XNode As XmlNode In Element13_
                        Try
                            INM_Str = INM_XNode.InnerText
                            INM_Arr.Add(INM_Str)
                        Catch ex As Exception

                        End Try
                    Next
                    Element14_ = ENVELOPE.SelectNodes("DBCORDERTERMPYMT")
                    qtyType_Str = Nothing
                    qtyType_Arr = New ArrayList
                    For Each qtyType_XNode As XmlNode In Element14_
                        Try
                            qtyType_Str = qtyType_XNode.InnerText
                            qtyType_Arr.Add(qtyType_Str)
                        Catch ex As Exception

                        End Try
                    Next
                    Element15_ = ENVELOPE.SelectNodes("DBCORDEROTHERREF")
                    rate_Str = Nothing
                    rate_Arr = New ArrayList
                    For Each rate_XNode As XmlNode In Element15_
                        Try
                            rate_Str = rate_XNode.InnerText
                            rate_Arr.Add(rate_Str)
                        Catch ex As Exception

                        End Try
                    Next

                    Element16_ = ENVELOPE.SelectNodes("DBCORDERDELTERM")
                    oqt_Str = Nothing
                    oqt_Arr = New ArrayList
                    For Each oqt_XNode As XmlNode In Element16_
                        Try
                            oqt_Str = oqt_XNode.InnerText
                            oqt_Arr.Add(oqt_Str)
                        Catch ex As Exception

                        End Try
                    Next

                    ' DBCREPTDELNODATE, DBCREPTDELDOCNO, DBCREPTDELREPTTHROUGH and
                    ' DBCREPTDELDESTINATION fill columns 18 to 21.
                    Element17_ = ENVELOPE.SelectNodes("DBCREPTDELNODATE")
                    amount_Str = Nothing
                    amount_Arr = New ArrayList
                    For Each amount_XNode As XmlNode In Element17_
                        Try
                            amount_Str = amount_XNode.InnerText
                            amount_Arr.Add(amount_Str)
                        Catch ex As Exception

                        End Try
                    Next

                    Element18_ = ENVELOPE.SelectNodes("DBCREPTDELDOCNO")
                    unit_Str = Nothing
                    unit_Arr = New ArrayList
                    For Each unit_XNode As XmlNode In Element18_
                        Try
                            unit_Str = unit_XNode.InnerText
                            unit_Arr.Add(unit_Str)
                        Catch ex As Exception

                        End Try
                    Next

                    Element19_ = ENVELOPE.SelectNodes("DBCREPTDELREPTTHROUGH")
                    Despatch_Str = Nothing
                    Despatch_Arr = New ArrayList
                    For Each Despatch_XNode As XmlNode In Element19_
                        Try
                            Despatch_Str = Despatch_XNode.InnerText
                            Despatch_Arr.Add(Despatch_Str)
                        Catch ex As Exception

                        End Try
                    Next


                    Element20_ = ENVELOPE.SelectNodes("DBCREPTDELDESTINATION")
                    altamount_Str = Nothing
                    altamount_Arr = New ArrayList
                    For Each altamount_XNode As XmlNode In Element20_
                        Try
                            altamount_Str = altamount_XNode.InnerText
                            altamount_Arr.Add(altamount_Str)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim Element21_ As XmlNodeList
                    Dim Element22_ As XmlNodeList
                    Dim Element23_ As XmlNodeList
                    Dim Element24_ As XmlNodeList
                    Dim Element25_ As XmlNodeList
                    Dim Element26_ As XmlNodeList
                    Dim Element27_ As XmlNodeList
                    Dim Element28_ As XmlNodeList

                    Dim Element29_ As XmlNodeList
                    Dim Element30_ As XmlNodeList
                    Dim Element31_ As XmlNodeList
                    Dim Element32_ As XmlNodeList


                    Dim PlaceRcpt_Str As String = Nothing
                    Dim Vessel_Str As String = Nothing
                    Dim PortLoad_Str As String = Nothing
                    Dim PortDis_Str As String = Nothing
                    Dim INM1_Str As String = Nothing
                    Dim qtyType1_Str As String = Nothing
                    Dim unit1_Str As String = Nothing
                    Dim rate1_Str As String = Nothing
                    Dim amount1_Str As String = Nothing
                    Dim vname1_Str As String = Nothing
                    Dim altamount1_Str As String = Nothing

                    Dim PlaceRcpt_Arr As ArrayList
                    Dim Vessel_Arr As ArrayList
                    Dim PortLoad_Arr As ArrayList
                    Dim PortDis_Arr As ArrayList
                    Dim INM1_Arr As ArrayList
                    Dim qtyType1_Arr As ArrayList
                    Dim unit1_Arr As ArrayList
                    Dim rate1_Arr As ArrayList
                    Dim amount1_Arr As ArrayList
                    Dim vname1_Arr As ArrayList
                    Dim altamount1_Arr As ArrayList

                    ' DBCPLACEOFRCPTBYSHIP, DBCVESSELFLIGHTNO, DBCPORTOFLOADING,
                    ' DBCPORTOFDISCHARGE and DBCCOUNTRYTO fill columns 22 to 26.
                    Element21_ = ENVELOPE.SelectNodes("DBCPLACEOFRCPTBYSHIP")
                    PlaceRcpt_Str = Nothing
                    PlaceRcpt_Arr = New ArrayList
                    For Each PlaceRcpt_XNode As XmlNode In Element21_
                        Try
                            PlaceRcpt_Str = PlaceRcpt_XNode.InnerText
                            PlaceRcpt_Arr.Add(PlaceRcpt_Str)
                        Catch ex As Exception

                        End Try
                    Next
                    Element22_ = ENVELOPE.SelectNodes("DBCVESSELFLIGHTNO")
                    Vessel_Str = Nothing
                    Vessel_Arr = New ArrayList
                    For Each Vessel_XNode As XmlNode In Element22_
                        Try
                            Vessel_Str = Vessel_XNode.InnerText
                            Vessel_Arr.Add(Vessel_Str)
                        Catch ex As Exception

                        End Try
                    Next
                    Element23_ = ENVELOPE.SelectNodes("DBCPORTOFLOADING")
                    PortLoad_Str = Nothing
                    PortLoad_Arr = New ArrayList
                    For Each PortLoad_XNode As XmlNode In Element23_
                        Try
                            PortLoad_Str = PortLoad_XNode.InnerText
                            PortLoad_Arr.Add(PortLoad_Str)
                        Catch ex As Exception

                        End Try
                    Next
                    Element24_ = ENVELOPE.SelectNodes("DBCPORTOFDISCHARGE")
                    PortDis_Str = Nothing
                    PortDis_Arr = New ArrayList
                    For Each PortDis_XNode As XmlNode In Element24_
                        Try
                            PortDis_Str = PortDis_XNode.InnerText
                            PortDis_Arr.Add(PortDis_Str)
                        Catch ex As Exception

                        End Try
                    Next
                    Element25_ = ENVELOPE.SelectNodes("DBCCOUNTRYTO")
                    INM1_Str = Nothing
                    INM1_Arr = New ArrayList
                    For Each INM1_XNode As XmlNode In Element25_
                        Try
                            INM1_Str = INM1_XNode.InnerText
                            INM1_Arr.Add(INM1_Str)
                        Catch ex As Exception

                        End Try
                    Next
                    ' DBCQTY and DBCALTUNITS fill columns 27 and 28 as raw text. Nothing is parsed
                    ' into numbers here.
                    Element26_ = ENVELOPE.SelectNodes("DBCQTY")
                    qtyType1_Str = Nothing
                    qtyType1_Arr = New ArrayList
                    For Each qtyType1_XNode As XmlNode In Element26_
                        Try
                            qtyType1_Str = qtyType1_XNode.InnerText
                            qtyType1_Arr.Add(qtyType1_Str)
                        Catch ex As Exception

                        End Try
                    Next
                    Element27_ = ENVELOPE.SelectNodes("DBCALTUNITS")
                    unit1_Str = Nothing
                    unit1_Arr = New ArrayList
                    For Each unit1_XNode As XmlNode In Element27_
                        Try
                            unit1_Str = unit1_XNode.InnerText
                            unit1_Arr.Add(unit1_Str)
                        Catch ex As Exception

                        End Try
                    Next
                    ' DBCRATE fills column 29 with its text unchanged, including any sign.
                    Element28_ = ENVELOPE.SelectNodes("DBCRATE")
                    rate1_Str = Nothing
                    rate1_Arr = New ArrayList
                    For Each rate1_XNode As XmlNode In Element28_
                        Try
                            rate1_Str = rate1_XNode.InnerText

                            rate1_Arr.Add(rate1_Str)
                        Catch ex As Exception

                        End Try
                    Next
                    Element29_ = ENVELOPE.SelectNodes("DBCAMOUNT")
                    amount1_Str = Nothing
                    amount1_Arr = New ArrayList
                    For Each amount1_XNode As XmlNode In Element29_
                        Try
                            amount1_Str = amount1_XNode.InnerText
                            ' Every hyphen is stripped, so a negative amount such as "-1,250.00"
                            ' shows as "1,250.00". A hyphen anywhere else in the text is dropped
                            ' too. The result fills column 30.
                            amount1_Str = amount1_Str.Replace("-", "")
                            amount1_Arr.Add(amount1_Str)
                        Catch ex As Exception

                        End Try
                    Next
                    Element30_ = ENVELOPE.SelectNodes("DBCADDLCOST")
                    vname1_Str = Nothing
                    vname1_Arr = New ArrayList
                    For Each vname1_XNode As XmlNode In Element30_
                        Try
                            vname1_Str = vname1_XNode.InnerText
                            ' DBCADDLCOST gets the same treatment as DBCAMOUNT: every hyphen is
                            ' removed, so "-45.00" becomes "45.00". It fills column 31.
                            vname1_Str = vname1_Str.Replace("-", "")
                            vname1_Arr.Add(vname1_Str)
                        Catch ex As Exception

                        End Try
                    Next
                    Element31_ = ENVELOPE.SelectNodes("DBCGROSSAMT")
                    altamount1_Str = Nothing
                    altamount1_Arr = New ArrayList
                    For Each altamount1_XNode As XmlNode In Element31_
                        Try
                            ' DBCGROSSAMT keeps any minus sign, unlike the two amounts above, and
                            ' fills column 32.
                            altamount1_Str = altamount1_XNode.InnerText
                            altamount1_Arr.Add(altamount1_Str)
                        Catch ex As Exception

                        End Try
                    Next


                    Element32_ = ENVELOPE.SelectNodes("DBCLEDAMT")
                    Openbal_Str = Nothing
                    Opnbal_Arr = New ArrayList
                    For Each Opnbal_XNode As XmlNode In Element32_
                        Try
                            ' DBCLEDAMT also keeps its sign and fills the last grid column, index
                            ' 33.
                            Openbal_Str = Opnbal_XNode.InnerText
                            Opnbal_Arr.Add(Openbal_Str)
                        Catch ex As Exception

                        End Try
                    Next

                    ' With no DBCDATE nodes the upper bound is -1 and the fill loop does not run.
                    ' With 5 nodes it runs for indexes 0 to 4.
                    Column_Count = Columnar_XNode.Count - 1

                    For srTemp_VAr1 = 0 To Column_Count


                        ' Rows are appended to whatever the grid already holds, since nothing in
                        ' this method clears it. Each cell below is written to the row just added.
                        DGV_Display.Rows.Add()

                        Try
                            ' Each cell has its own handler. If a list is shorter than the DBCDATE
                            ' list, the index raises an out-of-range error; it is caught, that
                            ' cell stays empty, and the rest of the row is still filled. Entries
                            ' beyond the DBCDATE count are never shown. The same holds for every
                            ' column through 33.
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = Vname_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Masterid_Arr(srTemp_VAr1)

                        Catch ex As Exception

                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Group_Arr(srTemp_VAr1)

                        Catch ex As Exception

                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = Dcst_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try
                        Try

                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = RecPdc_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Duedate_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = Overduedate_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = Gstin_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = Stno_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = Servicetaxno_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = ecnum_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(11).Value = Panno_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(12).Value = Cstno_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(13).Value = Narr_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(14).Value = INM_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(15).Value = qtyType_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(16).Value = rate_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(17).Value = oqt_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(18).Value = amount_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(19).Value = unit_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(20).Value = Despatch_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try


                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(21).Value = altamount_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(22).Value = PlaceRcpt_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(23).Value = Vessel_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try


                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(24).Value = PortLoad_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(25).Value = PortDis_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try


                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(26).Value = INM1_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try


                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(27).Value = qtyType1_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try


                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(28).Value = unit1_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try


                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(29).Value = rate1_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(30).Value = amount1_Arr(srTemp_VAr1)

                        Catch ex As Exception

                        End Try


                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(31).Value = vname1_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try


                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(32).Value = altamount1_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try

                        Try
                            ' Column 33 is the last one written. If the grid has fewer columns,
                            ' Cells throws and this handler drops the value.
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(33).Value = Opnbal_Arr(srTemp_VAr1)
                        Catch ex As Exception

                        End Try
                    Next

                Next
                If GFName = "PurchaseRegCol_Details" Then
                    GFName = "PurchaseRegCol_Details"
                ElseIf GFName = "PurchaseRegCol_Summary" Then
                    GFName = "PurchaseRegCol_Summary"
                End If


            Catch ex As Exception

                EndProgressBar()
                ' An error while parsing or filling the grid stops the method here, before any
                ' sheet is added.
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            ''######################################DATA DISPLAYING IN GRID VIEW COMPLETED HERE

            ''##################################################################################################################################

            If DGV_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            ' The first argument of Worksheets.Add is Before and the second is After. So the new
            ' sheet goes just after the active sheet and becomes the active sheet that every later
            ' ActiveSheet call writes to.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            ' GFName is read here, after the grid step, and used only to look up the sheet name.
            Dim REPORT_NAME As String = GFName
            Try
                ' The sheet is named "Vch_" plus the entry ListOfSheetNames gives for GFName. If
                ' the lookup or the rename throws, the sheet keeps the name Excel gave it. Excel
                ' refuses names longer than 31 characters and names already in use.
                Dim REPORT_NAME1 As String = ListOfSheetNames(REPORT_NAME)
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & REPORT_NAME1
            Catch ex As Exception

            End Try
            Try
                ' Errors from Delimiters are ignored, so the export continues either way.
                Delimiters()
            Catch ex As Exception

            End Try

            Dim Colheader As Integer = 0
            For Colheader = 0 To DGV_Display.Columns.Count - 1
                ' Row 1 gets every grid column's header text, with grid column n going to sheet
                ' column n+1. The column pruning later matches on exactly these texts.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1 + 0, Colheader + 1) = DGV_Display.Columns(Colheader).HeaderText.ToString
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            ' misValue passes Missing.Value as Range's optional second argument. So the range is
            ' cell A1 alone, and EntireRow bolds all of row 1.
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Leaving header text out of the copy means the pasted block holds only data rows,
                ' which fit under the header row already written.
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                ' GetClipboardContent copies only selected cells, so the whole grid is selected
                ' first. The selection stays that way afterwards.
                DGV_Display.SelectAll()

                ' GetClipboardContent gives the selected cells as tab-separated text, one line per
                ' row. That Unicode text goes onto the system clipboard and replaces whatever the
                ' user had copied.
                Dim dataObj As DataObject = DGV_Display.GetClipboardContent()
                Dim data = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(data, TextDataFormat.UnicodeText)

                ' The target runs from A2 to the last grid column's letter, in row RowCount + 1 to
                ' allow for the header. With 34 columns and 10 rows it ends in row 11 of column
                ' ConvertToLetter(34). Paste writes into this selection, and Excel reads each
                ' pasted cell as it would typed text.
                .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, misValue).Select()
                .Paste()
                ' The clipboard is emptied after the paste, so the copied rows do not stay there.
                Clipboard.Clear()
            End With
            ' The worksheet reference goes to releaseObject1 only once the With block is finished
            ' with it.
            releaseObject1(xlWorkSheet)

            ''###################################################### CODE FOR AUTOFITTING OF COLUMNS AND HEADER BOLDNESS########
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            ' Autofit runs before the alignment and width steps. It runs again after the header
            ' changes so the widths reflect the final header row.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' UsedRange spans the header and every pasted row, so all filled cells are top- and
            ' left-aligned.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Freezing panes with row 2 selected keeps row 1 fixed, so the headers stay visible
            ' while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' Row 1 is centered here, but a later step sets it back to left, so the headers end up
            ' left-aligned.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' After autofit, any column wider than 80 is capped at 80 and set to wrap. A long
            ' narration then grows taller rows instead of a wider column; a column autofitted to
            ' 120 ends at 80.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                ' ColumnWidth is read from Selection, which is why each pass selects the entire
                ' column before testing it.
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next i
            ''############################################################################################################################################################

            Try
                ' The scan runs from column 50 down to 1. Deleting a column shifts only the
                ' columns to its right, and those have already been checked. Columns beyond 50 are
                ' never examined.
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                ' ScreenUpdating stays off through the many selects and deletes. It comes back on
                ' after the loop, or at the end of the method if the loop throws.
                Globals.ThisAddIn.Application.ScreenUpdating = False
                For colHead As Integer = 50 To 1 Step -1
                    'GLOBAL ALTERATION OF COLUMNS, 1-COLUMN NUMBER(ALWAYS), START Sr. No- COLUMN INDEX, CHANGE FOR UR PARTICULAR SITUATION;
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "Gross Total" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                    'IF USER CHOOSES NOT TO DISPLAY ADDRESS
                    If Chk_PartyAddr.Checked = False Then
                        ' Each test compares the header cell with a fixed text. A column whose
                        ' grid header differs in any character is never removed by its checkbox,
                        ' and an empty header cell matches none of them.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "Address" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    'IF USER CHOOSES NOT TO DISPLAY Voucher Type
                    If Chk_VoucherType.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "Vch Type" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    'IF USER CHOOSES NOT TO DISPLAY Voucher Number
                    If Chk_VoucherNumber.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "Vch No" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    'IF USER CHOOSES NOT TO DISPLAY Supplier Inv No. and Date
                    If Chk_SupInvNo.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "Supplier InvNo and Date" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    'IF USER CHOOSES NOT TO DISPLAY Party
                    If Chk_SupplierName.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "Supplier" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If

                    'IF USER CHOOSES NOT TO DISPLAY Party Tax Reg No.
                    If Chk_PartyTaxRegNo.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "TIN or Sales No" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If

                    'IF USER CHOOSES NOT TO DISPLAY Party PAN NO.
                    If Chk_PAN.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "PAN No" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If

                    'IF USER CHOOSES NOT TO DISPLAY Party CST No
                    If Chk_CSTNumber.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "CST No" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    'IF USER CHOOSES NOT TO DISPLAY Party ST No
                    If Chk_ServiceTaxRegNo.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "Service Tax No" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    'IF USER CHOOSES NOT TO DISPLAY Party Excise No
                    If Chk_ExRegNo.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "Excise Reg No" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If

                    'IF USER CHOOSES NOT TO DISPLAY Voucher Narration
                    If Chk_VoucherNarration.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "Narration" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If

                    'IF USER CHOOSES NOT TO DISPLAY Receipts Details
                    If Chk_Receipt_DispatchDetails.Checked = False Then
                        ' Clearing this one checkbox removes up to four columns, each found by its
                        ' own header.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "Destination" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "Despatch Through" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "Rec Doc or LR No" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "Receipt Note No" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()

                        End If
                    End If


                    'IF USER CHOOSES NOT TO DISPLAY Order Details
                    If Chk_OrderDetails.Checked = False Then
                        ' The four order-detail headers are tested separately, so any that is
                        ' missing from row 1 is simply skipped.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "Terms of Delivery" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "Other Ref" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "Terms of Payment" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "Order No" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If

                    'IF USER CHOOSES NOT TO DISPLAY Import_Export Details
                    If Chk_Import_ExportDetails.Checked = False Then
                        ' Clearing Chk_Import_ExportDetails removes up to five columns, one per
                        ' shipping header.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "Country To" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "Port of Discharge" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "Port of Loading" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "Vessel or Flight No" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "Place of Receipt" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    'IF USER CHOOSES NOT TO DISPLAY Quantity Details
                    If Chk_QuantityDetails.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "Qty" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If

                    End If
                    'IF USER CHOOSES NOT TO DISPLAY Alternate Units
                    If Chk_Alternateunits.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "Alt Units" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If

                    End If
                    'IF USER CHOOSES NOT TO DISPLAY Rate Details
                    If Chk_RateDetails.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "Rate" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If

                    End If
                    'IF USER CHOOSES NOT TO DISPLAY Item Value
                    If Chk_ItemValue.Checked = False Then
                        ' This is the same "Value" column that gets the Comma style below. If it
                        ' is deleted here, the styling loop finds nothing to format.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "Value" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If

                    End If
                    'IF USER CHOOSES NOT TO DISPLAY Additional Costs
                    If Chk_Add_Cost.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "Addl Cost" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If

                    End If
                    'IF USER CHOOSES NOT TO DISPLAY GSTIN UIN DETAILS
                    If Chk_GSTIN_UIN.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "GSTIN_UIN" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If

                    End If
                Next colHead
                Globals.ThisAddIn.Application.ScreenUpdating = True
            Catch ex As Exception

            End Try
            ''#######################################################################################################

            ''##################################################################################################################################
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' Same scan from column 50 down to 1 as above. Nothing is deleted here, so the
                ' direction does not change the result.
                For colHead As Integer = 50 To 1 Step -1

                    ' Each column headed "Value" gets Excel's built-in Comma style, which shows
                    ' numbers with thousands separators and two decimals. Cells that Excel took as
                    ' text on paste are not affected.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colHead).Value = "Value" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(colHead).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If

                Next
                Globals.ThisAddIn.Application.ScreenUpdating = True
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            ''################################################################
            Try
                ' Selecting A2:AN2 and extending to entire columns left-aligns columns A through
                ' AN, which is 40 columns. That covers all 34 grid columns even before any are
                ' deleted.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:AN2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                ' Row 1 is left-aligned last, which overrides the centering applied earlier, so
                ' the headers line up with the left-aligned data.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            ''##################################################################################################################################
            ''#############DELETE AN XML FILE OF MODIFIED XML DOC
            EndProgressBar()
            Try
                ' The file from the XML fallback is removed whether or not this run used it. A
                ' failed delete is ignored.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            ''##################################################################################################################################

            Try

                ' Errors from HormoniseColName and HormoniseWorksheetName are ignored, so the form
                ' still closes.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            ' Cell A1 is selected last, so the active cell ends at the top-left after all the
            ' column selections.
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            ' The form closes only on this normal path. The early exits and the outer handler
            ' leave it open.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception

            ' Errors that no inner handler catches end up here. An example is a failed sheet add,
            ' or a clipboard step that gets no content back. Any sheet already added stays in the
            ' workbook with whatever was written to it.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
        End Try

        ' These lines run after a normal finish and after the outer handler, but not after the
        ' early Exit Sub returns above.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

#End Region
    '########################################################################################################

End Class
