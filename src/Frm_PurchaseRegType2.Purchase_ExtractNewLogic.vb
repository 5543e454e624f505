' Pulls purchase vouchers out of Tally as XML, turns each ledger line of each voucher into a row
' of DGV_PurchaseExtract, and then copies that grid into a new, formatted Excel worksheet. The
' request envelope is stored in the shared RequestXML and gReSecFld before Response_TallyRequest
' is called, and the text it returns is the export that gets parsed. After the rows are built, a
' Tally ODBC query fills in each ledger's parent and primary group, and the amount columns are
' reduced to digits and dots. The run is logged through the ALg* and ActivityLog* fields and
' TCAAT_AddTo_Table. The sheet is then pasted, trimmed of party and GST columns, filtered and
' renamed.
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel
Imports WINCER = WINCER_GRD

Partial Public Class Frm_PurchaseRegType2
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs the whole extraction in one pass. Rows are appended to DGV_PurchaseExtract without
    ''' clearing it first, so any rows already in the grid are pasted too. Every exit after the
    ''' progress bar starts calls EndProgressBar. Most steps swallow their own exceptions, so a
    ''' missing field or a failed lookup leaves cells empty and does not stop the run. Only a failed
    ''' Tally request or a failure while building rows outside the guarded reads ends it early with
    ''' a message.
    ''' </summary>
    Private Sub Purchase_ExtractNewLogic()

        ' Excel prompts and repainting are switched off while the sheet is built. The
        ' Tally-connection catch and the row-building catch turn ScreenUpdating back on before
        ' they exit.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' Only the Date parts are compared, so the time of day is ignored and a start equal to
            ' the end (a single day) is accepted.
            If Dtp_StartDate_Ext.Value.Date > Dtp_EndDate_Ext.Value.Date Then
                MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            STartProgressBar()
            Dim strReceiver As String = Nothing
            ' Reset so that, if neither source radio button is checked, RequestXML stays Nothing
            ' rather than keeping an envelope from an earlier run.
            RequestXML = Nothing
            Try
                If Rb_TallyGateway_Ext.Checked Then
                    ' The gateway envelope asks for the "Purchase Vouchers" report as XML and
                    ' carries no SVFROMDATE or SVTODATE, so the two date pickers have no effect on
                    ' this request.
                    RequestXML = "<ENVELOPE>" & _
                                     "<HEADER>" & _
                                         "<VERSION>1</VERSION>" & _
                                         "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                                         "<TYPE>Data</TYPE>" & _
                                         "<ID>Purchase Vouchers</ID>" & _
                                     "</HEADER>" & _
                                     "<BODY>" & _
                                         "<DESC>" & _
                                              "<STATICVARIABLES>" & _
                                                 "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                                             "</STATICVARIABLES>" & _
                                             "<TDL>" & _
                                                 "<TDLMESSAGE>" & _
                                                     "<REPORT NAME=""Purchase Vouchers"" ISMODIFY=""Yes"">" & _
                                                     "</REPORT>" & _
                                                 "</TDLMESSAGE>" & _
                                              "</TDL>" & _
                                         "</DESC>" & _
                                     "</BODY>" & _
                                 "</ENVELOPE>"
                ElseIf Rb_Custom_Ext.Checked Then
                    ' Same envelope plus a from and to date built from Day/Month/Year without zero
                    ' padding; for example, 5 April 2024 becomes "5/4/2024".
                    RequestXML = "<ENVELOPE>" & _
                                                             "<HEADER>" & _
                                                                 "<VERSION>1</VERSION>" & _
                                                                 "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                                                                 "<TYPE>Data</TYPE>" & _
                                                                 "<ID>Purchase Vouchers</ID>" & _
                                                             "</HEADER>" & _
                                                             "<BODY>" & _
                                                                 "<DESC>" & _
                                                                      "<STATICVARIABLES>" & _
                                                                         "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                                                                          "<SVFROMDATE TYPE=""Date"">" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & "</SVFROMDATE>" & _
                                                                          "<SVTODATE TYPE=""Date"">" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & "</SVTODATE>" & _
                                                                     "</STATICVARIABLES>" & _
                                                                     "<TDL>" & _
                                                                         "<TDLMESSAGE>" & _
                                                                             "<REPORT NAME=""Purchase Vouchers"" ISMODIFY=""Yes"">" & _
                                                                             "</REPORT>" & _
                                                                         "</TDLMESSAGE>" & _
                                                                     "</TDL>" & _
                                                                 "</DESC>" & _
                                                             "</BODY>" & _
                                                         "</ENVELOPE>"
                End If
                Try
                    ' Kept in gReSecFld because it is later copied into ALgReSecFld, so the
                    ' activity log records the exact request that was sent.
                    gReSecFld = RequestXML
                Catch ex As Exception
                End Try

                strReceiver = Nothing
                ' Any exception from the request lands in the catch below, which shows "Error in
                ' Tally Connection" and leaves before any row is built.
                strReceiver = Response_TallyRequest()

                Try
                    ' Removes every literal question mark from the reply, including ones inside
                    ' names. A Nothing reply makes Replace throw; that is swallowed, so Nothing
                    ' reaches the check after HttpReplace.
                    strReceiver = strReceiver.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                ' On the normal path HttpReplace therefore runs twice, once inside the request
                ' block and once here, and errors are ignored both times.
                HttpReplace()
            Catch ex As Exception

            End Try
            ' In VB a string compared with Nothing treats Nothing and "" alike, so an empty reply
            ' also ends the run here, with no sheet created.
            If strReceiver = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            Try
                Dim inputStr As String = strReceiver
                ' Strips encoded carriage returns, line feeds and &quot; from the raw text before
                ' it is parsed; the CR+LF pair is listed first so it goes as one match. For
                ' example, a narration "Paid&#13;&#10;cash" becomes "Paidcash", and quotation
                ' marks inside values disappear.
                Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                Dim _Regex As New Regex(pattern, RegexOptions.Compiled)
                Dim result As String = _Regex.Replace(inputStr, "")
                strReceiver = result
            Catch ex As Exception

            End Try

            Try

                Dim xmlDoc As New XmlDocument
                Try
                    ' If the text does not parse, GetNewXMLFile is given the reply and the
                    ' document is read instead from test_Db.XML under pfFolderPath\WINCER\T_CAAT.
                    ' That file is deleted near the end of the method.
                    xmlDoc.Load(New StringReader(strReceiver))
                Catch ex As Exception
                    GetNewXMLFile(strReceiver)
                    xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End Try


                Dim xmlnode As XmlNodeList
                ' The absolute path only matches vouchers directly under
                ' ENVELOPE/BODY/DATA/TALLYMESSAGE; an export with none there yields no rows, and
                ' the empty-sheet path follows.
                xmlnode = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/VOUCHER")

                ' Each voucher's header fields are read once and then repeated on every row that
                ' the voucher produces.
                For Each node1 As XmlNode In xmlnode
                    Dim DATENode As String = Nothing
                    Dim VOUCHERTYPENODE As String = Nothing
                    Dim VOUCHERNUMBERNODE As String = Nothing
                    Dim PARTYNAMENODE As String = Nothing
                    Dim PARTYGSTINNODE As String = Nothing
                    Dim NARRATIONNODE As String = Nothing
                    Dim GSTRegistrationType As String = Nothing
                    Dim StateName As String = Nothing
                    Dim placeOfSupply As String = Nothing

                    ' SelectSingleNode returns Nothing when the child is absent, so .InnerText
                    ' throws. Each field has its own Try so that one missing element only leaves
                    ' that field as Nothing.
                    Try
                        DATENode = node1.SelectSingleNode("DATE").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        VOUCHERTYPENODE = node1.SelectSingleNode("VOUCHERTYPENAME").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        VOUCHERNUMBERNODE = node1.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception

                    End Try
                    Try

                        PARTYNAMENODE = node1.SelectSingleNode("PARTYLEDGERNAME").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        NARRATIONNODE = node1.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        PARTYGSTINNODE = node1.SelectSingleNode("PARTYGSTIN").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        GSTRegistrationType = node1.SelectSingleNode("GSTREGISTRATIONTYPE").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        StateName = node1.SelectSingleNode("STATENAME").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        placeOfSupply = node1.SelectSingleNode("PLACEOFSUPPLY").InnerText
                    Catch ex As Exception

                    End Try
                    Dim datcorr As String = Nothing

                    Try
                        ' DATE is read as yyyymmdd; for example, "20240415" gives day "15", month
                        ' "04" and year "2024".
                        If DATENode IsNot Nothing AndAlso DATENode.Length >= 8 Then
                            ' This value is overwritten by the next line. The CDate only matters
                            ' if it throws (for example, on a culture that reads 15/04/2024 as
                            ' month 15). The catch then builds the same "15 <month> 2024" text, so
                            ' the result is the same either way.
                            datcorr = CDate(DATENode.Substring(6, 2) & "/" & DATENode.Substring(4, 2) & "/" & DATENode.Substring(0, 4))
                            datcorr = DATENode.Substring(6, 2) & " " & getMonthName(DATENode.Substring(4, 2)) & " " & DATENode.Substring(0, 4)
                        End If
                    Catch ex As Exception

                        ' A DATE shorter than eight characters never reaches this block; it leaves the
                        ' date cell empty.
                        datcorr = DATENode.Substring(6, 2) & " " & getMonthName(DATENode.Substring(4, 2)) & " " & DATENode.Substring(0, 4)
                    End Try
                    ' Adds the voucher's first row. Cells 0, 2, 3, 6, 7 and 10 to 13 hold header
                    ' fields. Cells 1, 4 and 5 come from the first ledger entry, and cells 8 and 9
                    ' from the ODBC lookup later on.
                    DGV_PurchaseExtract.Rows.Add()
                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(0).Value = datcorr
                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(2).Value = VOUCHERTYPENODE
                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(3).Value = VOUCHERNUMBERNODE
                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(6).Value = PARTYNAMENODE
                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(7).Value = NARRATIONNODE
                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(10).Value = PARTYGSTINNODE
                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(11).Value = GSTRegistrationType
                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(12).Value = StateName
                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(13).Value = placeOfSupply
                    Dim LEDGERENTRIESnode As XmlNodeList
                    LEDGERENTRIESnode = node1.SelectNodes("LEDGERENTRIES.LIST")
                    ' The counter is shared by all three entry loops below and is never reset
                    ' between them. Only the very first entry of the voucher, from whichever list
                    ' has one, goes on the row just added.
                    Dim i As Integer = 0
                    For Each node3 As XmlNode In LEDGERENTRIESnode


                        ' When i is zero, the entry fills the header row. Later entries each add a
                        ' new row that repeats the header fields. A voucher with no entries in any
                        ' list keeps one row with blank ledger and amount cells.
                        If i = 0 Then
                            Dim Ledname As String = ""
                            Dim Ledamount As String = ""
                            ' If LEDGERNAME is missing, the AMOUNT read is skipped and both stay
                            ' "". If only AMOUNT is missing, the name is kept and the amount stays
                            ' "", which goes to column 5.
                            Try
                                Ledname = node3.SelectSingleNode("LEDGERNAME").InnerText
                                Ledamount = node3.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try

                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(1).Value = Ledname
                            ' Routes the amount by sign. "-2500.00" goes to column 4 as "2500.00",
                            ' and "2500.00" goes to column 5 unchanged. When the text has "=",
                            ' only the part between the first and second "=" is kept, with "-₹ "
                            ' or " ₹ " removed.
                            If Ledamount.Contains("-") Then
                                If Ledamount.Contains("=") Then
                                    Dim ar As String() = Ledamount.Split("=")
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = ar(1).Replace("-₹ ", "")
                                Else
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = Ledamount.Replace("-", "")
                                End If
                            Else
                                If Ledamount.Contains("=") Then
                                    Dim ar As String() = Ledamount.Split("=")
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = ar(1).Replace(" ₹ ", "")

                                Else
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = Ledamount
                                End If
                            End If
                        Else
                            ' Continuation row: the header fields are copied again so that each
                            ' row can be filtered or sorted on its own in Excel.
                            DGV_PurchaseExtract.Rows.Add()
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(0).Value = datcorr
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(2).Value = VOUCHERTYPENODE
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(3).Value = VOUCHERNUMBERNODE
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(6).Value = PARTYNAMENODE
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(7).Value = NARRATIONNODE
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(10).Value = PARTYGSTINNODE
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(11).Value = GSTRegistrationType
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(12).Value = StateName
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(13).Value = placeOfSupply
                            Dim Ledname As String = ""
                            Dim Ledamount As String = ""
                            Try
                                Ledname = node3.SelectSingleNode("LEDGERNAME").InnerText
                                Ledamount = node3.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try

                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(1).Value = Ledname
                            If Ledamount.Contains("-") Then
                                If Ledamount.Contains("=") Then
                                    Dim ar As String() = Ledamount.Split("=")
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = ar(1).Replace("-₹ ", "")
                                Else
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = Ledamount.Replace("-", "")
                                End If
                            Else
                                If Ledamount.Contains("=") Then
                                    Dim ar As String() = Ledamount.Split("=")
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = ar(1).Replace(" ₹ ", "")

                                Else
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = Ledamount
                                End If
                            End If

                        End If
                        i = i + 1
                    Next
                    ' Only this list is wrapped in a Try. An error here skips the rest of this
                    ' list but keeps the voucher, while an error in the other two loops ends the
                    ' whole extraction through the catch after the voucher loop.
                    Try
                        Dim ALLLEDGERENTRIESnode As XmlNodeList
                        ALLLEDGERENTRIESnode = node1.SelectNodes("ALLLEDGERENTRIES.LIST")
                        For Each node3 As XmlNode In ALLLEDGERENTRIESnode
                            If i = 0 Then
                                Dim LEDGERNAME As String = ""
                                Dim AMOUNT As String = ""
                                Try
                                    LEDGERNAME = node3.SelectSingleNode("LEDGERNAME").InnerText
                                    AMOUNT = node3.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(1).Value = LEDGERNAME
                                If AMOUNT.Contains("-") Then
                                    If AMOUNT.Contains("=") Then
                                        Dim ar As String() = AMOUNT.Split("=")
                                        DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = ar(1).Replace("-₹ ", "")
                                    Else
                                        DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = AMOUNT.Replace("-", "")
                                    End If
                                Else
                                    If AMOUNT.Contains("=") Then
                                        Dim ar As String() = AMOUNT.Split("=")
                                        DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = ar(1).Replace(" ₹ ", "")

                                    Else
                                        DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = AMOUNT

                                    End If
                                End If
                            Else
                                DGV_PurchaseExtract.Rows.Add()
                                DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(0).Value = datcorr
                                DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(2).Value = VOUCHERTYPENODE
                                DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(3).Value = VOUCHERNUMBERNODE
                                DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(6).Value = PARTYNAMENODE
                                DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(7).Value = NARRATIONNODE
                                DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(10).Value = PARTYGSTINNODE
                                DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(11).Value = GSTRegistrationType
                                DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(12).Value = StateName
                                DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(13).Value = placeOfSupply

                                Dim LEDGERNAME As String = ""
                                Dim AMOUNT As String = ""
                                Try
                                    LEDGERNAME = node3.SelectSingleNode("LEDGERNAME").InnerText
                                    AMOUNT = node3.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(1).Value = LEDGERNAME
                                If AMOUNT.Contains("-") Then
                                    If AMOUNT.Contains("=") Then
                                        Dim ar As String() = AMOUNT.Split("=")
                                        DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = ar(1).Replace("-₹ ", "")
                                    Else
                                        DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = AMOUNT.Replace("-", "")
                                    End If
                                Else
                                    If AMOUNT.Contains("=") Then
                                        Dim ar As String() = AMOUNT.Split("=")
                                        DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = ar(1).Replace(" ₹ ", "")

                                    Else
                                        DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = AMOUNT

                                    End If
                                End If
                            End If
                            i = i + 1
                        Next
                    Catch ex As Exception

                    End Try

                    Dim ALLINVENTORYENTRIESnode As XmlNodeList
                    ' Reads the accounting allocations nested inside inventory entries, so rows
                    ' are produced per allocation, not per stock item. An inventory entry without
                    ' allocations adds nothing.
                    ALLINVENTORYENTRIESnode = node1.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                    For Each node3 As XmlNode In ALLINVENTORYENTRIESnode


                        ' Because i carries over from the two loops above, this branch only runs
                        ' when the voucher had no ledger entries in either list.
                        If i = 0 Then
                            Dim LEDGERNAME2 As String = ""

                            Dim AMOUNT2 As String = ""
                            Try
                                LEDGERNAME2 = node3.SelectSingleNode("LEDGERNAME").InnerText
                                AMOUNT2 = node3.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try

                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(1).Value = LEDGERNAME2

                            If AMOUNT2.Contains("-") Then
                                If AMOUNT2.Contains("=") Then
                                    Dim ar As String() = AMOUNT2.Split("=")
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = ar(1).Replace("-₹ ", "")
                                Else
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = AMOUNT2.Replace("-", "")
                                End If
                            Else
                                If AMOUNT2.Contains("=") Then
                                    Dim ar As String() = AMOUNT2.Split("=")
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = ar(1).Replace(" ₹ ", "")

                                Else
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = AMOUNT2

                                End If
                            End If
                        Else
                            DGV_PurchaseExtract.Rows.Add()
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(0).Value = datcorr
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(2).Value = VOUCHERTYPENODE
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(3).Value = VOUCHERNUMBERNODE
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(6).Value = PARTYNAMENODE
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(7).Value = NARRATIONNODE
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(10).Value = PARTYGSTINNODE
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(11).Value = GSTRegistrationType
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(12).Value = StateName
                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(13).Value = placeOfSupply

                            Dim LEDGERNAME2 As String = ""
                            Dim AMOUNT2 As String = ""
                            Try
                                LEDGERNAME2 = node3.SelectSingleNode("LEDGERNAME").InnerText
                                AMOUNT2 = node3.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try

                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(1).Value = LEDGERNAME2
                            If AMOUNT2.Contains("-") Then
                                If AMOUNT2.Contains("=") Then
                                    Dim ar As String() = AMOUNT2.Split("=")
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = ar(1).Replace("-₹ ", "")
                                Else
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = AMOUNT2.Replace("-", "")
                                End If
                            Else
                                If AMOUNT2.Contains("=") Then
                                    Dim ar As String() = AMOUNT2.Split("=")

                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = ar(1).Replace(" ₹ ", "")

                                Else
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = AMOUNT2
                                End If
                            End If
                        End If
                        i = i + 1
                    Next
                Next

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            ' Enriches rows with ledger data over Tally ODBC. Any failure to connect or query is
            ' swallowed, leaving columns 8 and 9 blank.
            Try
                Dim dtLedger = New Data.Odbc.OdbcConnection
                Dim dt As New DataTable
                Try
                    ' Picks the DSN that matches the process bitness, 32-bit when pointers are 4
                    ' bytes and 64-bit when they are 8. Both point at port 9000 on the local
                    ' machine.
                    If IntPtr.Size = 4 Then
                        dtLedger = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        dtLedger = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception

                End Try


                Dim Longname As String = ""
                ' Returns one row per ledger, with row(0) as the name, row(1) as the parent and
                ' row(2) as the primary group, as used in the matching loop below.
                Longname = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"


                dtLedger.Open()
                Dim myCommanLedger As New OdbcDataAdapter(Longname, dtLedger)
                ' The Finally closes and disposes the connection and adapter even when Fill
                ' throws; that exception is then ignored by the outer catch.
                Try
                    myCommanLedger.Fill(dt)
                Finally
                    dtLedger.Close()
                    myCommanLedger.Dispose()
                    dtLedger.Dispose()
                End Try

                ' Compares every ledger with every grid row using a case-insensitive exact match
                ' on column 1. Rows with no matching ledger keep 8 and 9 empty, and if names
                ' repeat, the last match wins.
                For Each row As DataRow In dt.Rows
                    For i As Integer = 0 To DGV_PurchaseExtract.RowCount - 1
                        If LCase(row(0)) = LCase(DGV_PurchaseExtract.Rows(i).Cells(1).Value) Then
                            DGV_PurchaseExtract.Rows(i).Cells(8).Value = row(1)
                            DGV_PurchaseExtract.Rows(i).Cells(9).Value = row(2)
                        End If
                    Next
                Next
            Catch ex As Exception

            End Try

            Try
                For i As Integer = 0 To DGV_PurchaseExtract.Rows.Count - 1
                    If DGV_PurchaseExtract.Rows(i).Cells(4).Value IsNot Nothing Then
                        ' The minus is stripped first, then every character that is not a digit or
                        ' "." is removed. For example, "₹ 1,234.50" becomes "1234.50".
                        DGV_PurchaseExtract.Rows(i).Cells(4).Value = DGV_PurchaseExtract.Rows(i).Cells(4).Value.ToString.Replace("-", "")
                        Dim Str As String = DGV_PurchaseExtract.Rows(i).Cells(4).Value
                        If Str <> Nothing Then
                            ' The loop walks the string as it was when the loop began. Replace
                            ' drops all copies of a character at once, so later repeats of it find
                            ' nothing to remove.
                            For Each c As Char In Str
                                Select Case c
                                    Case "0"c To "9"c, "."c
                                    Case Else
                                        Str = Str.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_PurchaseExtract.Rows(i).Cells(4).Value = Str
                    End If

                    If DGV_PurchaseExtract.Rows(i).Cells(5).Value IsNot Nothing Then
                        Dim Str As String = (DGV_PurchaseExtract.Rows(i).Cells(5).Value)
                        ' An empty string is also skipped here, since "" equals Nothing in VB
                        ' string comparison.
                        If Str <> Nothing Then
                            For Each c As Char In Str
                                Select Case c
                                    Case "0"c To "9"c, "."c
                                    Case Else
                                        Str = Str.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_PurchaseExtract.Rows(i).Cells(5).Value = Str
                    End If
                Next

            Catch ex As Exception

            End Try


            ' Right-aligns only the two amount columns in the form's grid; the worksheet gets its
            ' own alignment later.
            DGV_PurchaseExtract.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_PurchaseExtract.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' GFName names this function for the activity log and is copied into
            ' ALgReActualFuncName below.
            GFName = "PurchaseRegister_Extract"

            ' Fills the activity-log fields and then calls TCAAT_AddTo_Table. Every failure here
            ' is swallowed so that logging never stops the sheet from being written.
            Try
                Try
                    GetCompanyName()

                Catch ex As Exception

                End Try

                ALgReActualFuncName = GFName
                ALgReFirstFld = gReFirstFld
                ALgReSecFld = gReSecFld
                Try
                    ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                Catch ex As Exception

                End Try
                Try
                    ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Catch ex As Exception

                End Try
                Try
                    ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                Catch ex As Exception

                End Try
                ALgReintFld = "Purchase - Extract"
                ' Called only after all the ALg* fields and the workbook name, sheet name and path
                ' have been filled in, since those are set just above.
                TCAAT_AddTo_Table(1)
            Catch ex As Exception

            End Try
            ' Both branches add and name a new sheet, but only the non-empty branch writes data.
            ' An empty sheet later gets "No Records Found" from the blank-row check.
            If DGV_PurchaseExtract.RowCount = 0 Then
                ' The omitted first argument is Before, so the new sheet goes after the active
                ' sheet and becomes the active one that the following lines act on.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim sh_Nme As String = "PurchaseReg_Vouchers"
                Dim Sheet_Name As String
                Try
                    ' If ListOfSheetNames or the rename fails, the error is ignored and the sheet
                    ' keeps Excel's default name.
                    Sheet_Name = ListOfSheetNames(sh_Nme)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = Sheet_Name
                Catch
                End Try
            Else
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim sh_Nme As String = "PurchaseReg_Vouchers"
                Dim Sheet_Name As String
                Try
                    Sheet_Name = ListOfSheetNames(sh_Nme)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = Sheet_Name
                Catch
                End Try

                ' The name of the newly created sheet is recorded in the shared Deleted_ShtName.
                Deleted_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name

                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                ' Row 1 receives the grid's header texts; column r of the grid maps to sheet
                ' column r + 1 because Excel cells are 1-based.
                For r As Integer = 0 To DGV_PurchaseExtract.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, r + 1) = DGV_PurchaseExtract.Columns(r).HeaderText.ToString()
                Next
                Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                Dim wb As Object = xlSheet

                wb.Range("A1", misValue).EntireRow.Font.Bold = True

                ' Copies the grid through the clipboard as tab-separated Unicode text without
                ' headers, because the headers are already in row 1. The user's clipboard is
                ' overwritten and cleared afterwards.
                DGV_PurchaseExtract.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_PurchaseExtract.SelectAll()
                Dim dataObj As DataObject = TryCast(DGV_PurchaseExtract.GetClipboardContent, DataObject)
                Dim str As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(str, TextDataFormat.UnicodeText)
                ' The target starts at A2 and ends at the column ConvertToLetter gives for the
                ' column count, on row RowCount + 1; for example, 50 grid rows end on row 51.
                wb.Range("A2:" & ConvertToLetter(DGV_PurchaseExtract.ColumnCount) & (DGV_PurchaseExtract.RowCount + 1), misValue).Select()
                wb.Paste()
                Clipboard.Clear()
                wb = Nothing
                releaseObject1(xlSheet)

                ' The general formatting comes first. The header row and column widths are
                ' adjusted again below, after the freeze.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Dim i12 As Object
                ' Each column is selected because the width test reads Selection. Columns
                ' autofitted wider than 80 are capped at 80 and set to wrap text instead.
                For i12 = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i12 + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i12 + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i12 + 1).select()
                Next

                ' Columns E and F hold grid columns 4 and 5, the two amount columns, and get the
                ' Comma number style.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Try
                    ' Right-aligns columns A, D, E and F; Application.Cells here refers to the
                    ' active sheet.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 1).select()

                Catch ex As Exception

                End Try


            End If
            FreezeHeaderRow()
            EndProgressBar()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' The scan runs from column 15 down to 1 because deleting a column shifts the ones
                ' to its right leftward. Going right to left means those shifted columns have
                ' already been checked, so none is skipped. Columns past 15 are not examined.
                Dim i As Integer = 15

                While i >= 1
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Narration" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "PartyName" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "PartyGSTIN" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "GST_Registration_Type" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "State" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Place_of_Supply" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If

                    i = i - 1
                End While
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.Cells(1, 1).select()
            Try
                ' Removes the fallback file that the XML load may have read, so a later run cannot
                ' pick up stale data.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML") Then

                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")


                End If
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Turns on AutoFilter for the region around A1, which is the header row and the
                ' pasted data.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Try
                ' If the first five cells of row 2 are all empty, the extract is treated as having
                ' no data. And evaluates all five tests, and A1:XFD1048576 covers the whole
                ' worksheet before the message is written.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception

            End Try
            ' Leaves the cursor on A1 of the new sheet on every successful path.
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            ' Any other failure stops the progress bar and shows the error to the user.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub
End Class
