' Fetches one month of sales vouchers as XML for Month_StartDate to Month_EndDate and flattens
' each voucher into rows of DGV_DisplayMonthWise, one row per ledger line. When a group option is
' ticked, it fills each ledger's parent and primary group from an ODBC query. It then pastes the
' grid into a new worksheet of the workbook open in xlApp, formats it, and drops the columns the
' user did not tick. State passes through form members: RequestXML carries the request, MonthName
' and the Rb_MW_ buttons choose GFName, and the worksheet name is recorded in
' Ary_SelectedMonthNames. When direct parsing fails, test_Db.XML under pfFolderPath is the
' fallback copy, and it is deleted near the end.
Imports System.Data.Odbc
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Xml
Imports WINCER_GRD.DataGridZOOM

Partial Public Class Frm_SalesReg_Basic
    Inherits Form

    ''' <summary>
    ''' Requires xlApp to hold an active workbook and sheet, and requires Month_StartDate,
    ''' Month_EndDate and MonthName to be set beforehand. Each run adds exactly one sheet, placed
    ''' after the sheet that was active, unless it stops early on a connection, parse or
    ''' empty-response error.
    ''' </summary>
    Private Sub SalesVouchers_MonthlyReports4AutoSeries()
        ' Both switches stay off for the whole build, so the many Select, Delete and format calls
        ' below neither prompt the user nor redraw the screen.
        xlApp.DisplayAlerts = False
        xlApp.ScreenUpdating = False
        ' The grid is filled by hand with Rows.Add below, so any earlier data binding is removed
        ' first. A bound grid does not allow its rows to be cleared directly.
        DGV_DisplayMonthWise.DataSource = Nothing
        DGV_DisplayMonthWise.Rows.Clear()

        Try
            ' Every early Return further down calls EndProgressBar first, so the bar never stays
            ' running after this method leaves.
            STartProgressBar()
            Dim Tally_Response_Data As String = Nothing
            RequestXML = Nothing
            Try

                ' The dates go into the request as they are, wrapped in literal double quotes
                ' through Chr(34). They must therefore already be in the form the server accepts,
                ' because nothing here reformats them.
                RequestXML = "<ENVELOPE>" & _
                            "<HEADER>" & _
                                "<VERSION>1</VERSION>" & _
                                "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                                "<TYPE>Data</TYPE>" & _
                                "<ID>Sales Vouchers</ID>" & _
                            "</HEADER>" & _
                            "<BODY>" & _
                                "<DESC>" & _
                                    "<STATICVARIABLES>" & _
                                        "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                                        "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & Month_StartDate & Chr(34) & "</SVFROMDATE>" & _
                                        "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & Month_EndDate & Chr(34) & "</SVTODATE>" & _
                                    "</STATICVARIABLES>" & _
                                    "<TDL>" & _
                                        "<TDLMESSAGE>" & _
                                            "<REPORT NAME=" & Chr(34) & "Sales Vouchers" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & "></REPORT>" & _
                                        "</TDLMESSAGE>" & _
                                    "</TDL>" & _
                                "</DESC>" & _
                            "</BODY>" & _
                        "</ENVELOPE>"
                Tally_Response_Data = Nothing
                ' The request is handed over only through the RequestXML field set just above,
                ' since this call takes no argument.
                Tally_Response_Data = Response_TallyRequest()
                Try
                    ' If the response is Nothing, Replace throws and the empty Catch keeps it
                    ' Nothing. The check further down then ends the run without creating a sheet.
                    Tally_Response_Data = Tally_Response_Data.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    ' Any failure in HttpReplace is ignored, so parsing goes ahead whatever the
                    ' call did.
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' A failure while building or sending the request turns screen updating back on,
                ' reports the error and stops before any sheet is added.
                EndProgressBar()
                xlApp.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return

            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' For a String, comparison with Nothing is also true for an empty string. So both a
            ' missing and an empty response end the run silently.
            If Tally_Response_Data = Nothing Then
                EndProgressBar()
                Return
            End If


            Try
                Dim oldString As String = Tally_Response_Data
                ' The encoded line breaks and the &quot; references are removed from the raw text.
                ' Multi-line narrations therefore arrive as one line and lose their quote marks.
                Dim regex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim newString As String = regex.Replace(oldString, "")
                Tally_Response_Data = newString
            Catch ex As Exception

            End Try


            Try
                Dim xmlDoc As New XmlDocument
                Try
                    ' The response is parsed straight from memory first. Only if that throws is
                    ' the text handed to GetNewXMLFile and the document read back from
                    ' test_Db.XML. If that second load also throws, the outer Catch reports it and
                    ' returns.
                    xmlDoc.Load(New StringReader(Tally_Response_Data))
                Catch ex As Exception
                    GetNewXMLFile(Tally_Response_Data)
                    xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Dim xNodelst As XmlNodeList
                ' The path is absolute from the document root. Each VOUCHER found produces at
                ' least one grid row, even when it has no ledger lines.
                xNodelst = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/VOUCHER")
                For Each nde As XmlNode In xNodelst
                    Dim dt, vt, vn, party, nrm As String
                    dt = Nothing
                    vt = Nothing
                    vn = Nothing
                    party = Nothing
                    nrm = Nothing
                    Dim PrtyGstin, GstRegType, StName, Pos As String
                    PrtyGstin = Nothing
                    GstRegType = Nothing
                    StName = Nothing
                    Pos = Nothing

                    ' Each field is read in its own Try. A missing element makes SelectSingleNode
                    ' return Nothing, so InnerText throws and the field stays Nothing. That cell
                    ' is simply left empty, and the other fields are still read.
                    Try
                        dt = nde.SelectSingleNode("DATE").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        vt = nde.SelectSingleNode("VOUCHERTYPENAME").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        vn = nde.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        party = nde.SelectSingleNode("PARTYLEDGERNAME").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        nrm = nde.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        PrtyGstin = nde.SelectSingleNode("PARTYGSTIN").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        GstRegType = nde.SelectSingleNode("GSTREGISTRATIONTYPE").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        StName = nde.SelectSingleNode("STATENAME").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        Pos = nde.SelectSingleNode("PLACEOFSUPPLY").InnerText
                    Catch ex As Exception

                    End Try

                    Dim fd As String = Nothing
                    Try
                        ' The date is expected as yyyyMMdd. For "20230415" the parts are "15",
                        ' "04" and "2023", giving "15 " & getMonthName("04") & " 2023". Whatever
                        ' CDate yields is overwritten on the next line. If CDate throws, the Catch
                        ' builds the same text.
                        If Not dt Is Nothing AndAlso dt <> "" Then
                            fd = CDate(dt.Substring(6, 2) & "/" & dt.Substring(4, 2) & "/" & dt.Substring(0, 4))
                            fd = dt.Substring(6, 2) & " " & getMonthName(dt.Substring(4, 2)) & " " & dt.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        ' A date shorter than eight characters makes Substring throw here as well,
                        ' inside the Catch. That error reaches the outer Catch and abandons the
                        ' whole export with a message.
                        fd = dt.Substring(6, 2) & " " & getMonthName(dt.Substring(4, 2)) & " " & dt.Substring(0, 4)
                    End Try
                    ' This first row for the voucher gets the header fields in columns 0, 2, 3, 6,
                    ' 7 and 10 to 13. Columns 1, 4 and 5 wait for the first ledger line, and
                    ' columns 8 and 9 are filled only by the ODBC step.
                    DGV_DisplayMonthWise.Rows.Add()

                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = fd
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = vt
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = vn
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(6).Value = party
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(7).Value = nrm
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = PrtyGstin
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = GstRegType
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = StName
                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = Pos

                    Dim nodeList As XmlNodeList
                    ' rcunt counts ledger lines across all three node lists of this voucher and is
                    ' not reset between them. So whichever list yields the voucher's first line
                    ' fills the row added above, and each later line adds a new row that repeats
                    ' the voucher fields. A voucher with three ledger lines gives three rows.
                    nodeList = nde.SelectNodes("LEDGERENTRIES.LIST")
                    Dim rcunt As Integer = 0
                    For Each node As XmlNode In nodeList
                        If rcunt = 0 Then
                            Dim ldgr, lamt As String
                            ldgr = ""
                            lamt = ""
                            ' Both reads share one Try. If LEDGERNAME is missing, the AMOUNT read
                            ' is skipped and lamt stays "". If only AMOUNT is missing, the ledger
                            ' name is kept.
                            Try
                                ldgr = node.SelectSingleNode("LEDGERNAME").InnerText
                                lamt = node.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception
                            End Try
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = ldgr
                            ' The sign chooses the column: text containing "-" goes to column 4,
                            ' anything else to column 5. An empty lamt therefore writes "" into
                            ' column 5. For text with "=", only the part after the first "=" is
                            ' kept. For example, "x=-₹ 250.00" gives "-₹ 250.00", which becomes
                            ' "250.00" here. A plain "-1500.00" becomes "1500.00".
                            If lamt.Contains("-") Then
                                If lamt.Contains("=") Then
                                    Dim ar() As String = lamt.Split("=")
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = ar(1).Replace("-₹ ", "")
                                Else
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = lamt.Replace("-", "")
                                End If
                            Else
                                ' A non-negative "=" form has " ₹ " removed, with a space on each
                                ' side, and any characters left over are stripped later by the
                                ' digit filter.
                                If lamt.Contains("=") Then
                                    Dim ar() As String = lamt.Split("=")
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = ar(1).Replace(" ₹ ", "")
                                Else
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = lamt
                                End If
                            End If
                        Else
                            ' Lines after the first get a fresh row, and the voucher fields are
                            ' copied into it so each row stands on its own when filtered or sorted
                            ' in the sheet.
                            DGV_DisplayMonthWise.Rows.Add()
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = fd
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = vt
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = vn
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(6).Value = party
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(7).Value = nrm
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = PrtyGstin
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = GstRegType
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = StName
                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = Pos

                            Dim ldgr, lamt As String
                            ldgr = ""
                            lamt = ""
                            Try
                                ldgr = node.SelectSingleNode("LEDGERNAME").InnerText
                                lamt = node.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception
                            End Try

                            DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = ldgr
                            If lamt.Contains("-") Then
                                If lamt.Contains("=") Then
                                    Dim ar() As String = lamt.Split("=")
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = ar(1).Replace("-₹ ", "")
                                Else
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = lamt.Replace("-", "")
                                End If
                            Else
                                If lamt.Contains("=") Then
                                    Dim ar() As String = lamt.Split("=")
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = ar(1).Replace(" ₹ ", "")
                                Else
                                    DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = lamt
                                End If
                            End If
                        End If
                        rcunt = rcunt + 1
                    Next

                    Try
                        ' This list has its own Try, so an error drops only the rest of this list
                        ' for the current voucher. The inventory allocations below are still read.
                        Dim nodeList1 As XmlNodeList = nde.SelectNodes("ALLLEDGERENTRIES.LIST")
                        For Each node As XmlNode In nodeList1
                            ' When the voucher had no LEDGERENTRIES.LIST nodes, rcunt is still 0
                            ' here, and the first node of this list fills the voucher's first row.
                            If rcunt = 0 Then
                                Dim ldgr, lamt As String
                                ldgr = ""
                                lamt = ""
                                Try
                                    ldgr = node.SelectSingleNode("LEDGERNAME").InnerText
                                    lamt = node.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = ldgr
                                If lamt.Contains("-") Then
                                    If lamt.Contains("=") Then
                                        Dim ar() As String = lamt.Split("=")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = ar(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = lamt.Replace("-", "")
                                    End If
                                Else
                                    If lamt.Contains("=") Then
                                        Dim ar() As String = lamt.Split("=")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = ar(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = lamt
                                    End If
                                End If
                            Else
                                DGV_DisplayMonthWise.Rows.Add()
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = fd
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = vt
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = vn
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(6).Value = party
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(7).Value = nrm
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = PrtyGstin
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = GstRegType
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = StName
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = Pos

                                Dim ldgr, lamt As String
                                ldgr = ""
                                lamt = ""
                                Try
                                    ldgr = node.SelectSingleNode("LEDGERNAME").InnerText
                                    lamt = node.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = ldgr
                                If lamt.Contains("-") Then
                                    If lamt.Contains("=") Then
                                        Dim ar() As String = lamt.Split("=")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = ar(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = lamt.Replace("-", "")
                                    End If
                                Else
                                    If lamt.Contains("=") Then
                                        Dim ar() As String = lamt.Split("=")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = ar(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = lamt
                                    End If
                                End If

                            End If
                            rcunt = rcunt + 1
                        Next
                    Catch ex As Exception
                    End Try

                    Try
                        ' Ledger allocations nested under inventory lines are the third source of
                        ' rows. They follow the same first-row and new-row rule, and rcunt keeps
                        ' counting from the two lists above.
                        Dim nodeList1 As XmlNodeList = nde.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                        For Each node As XmlNode In nodeList1
                            If rcunt = 0 Then
                                Dim ldgr, lamt As String
                                ldgr = ""
                                lamt = ""
                                Try
                                    ldgr = node.SelectSingleNode("LEDGERNAME").InnerText
                                    lamt = node.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = ldgr
                                If lamt.Contains("-") Then
                                    If lamt.Contains("=") Then
                                        Dim ar() As String = lamt.Split("=")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = ar(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = lamt.Replace("-", "")
                                    End If
                                Else
                                    If lamt.Contains("=") Then
                                        Dim ar() As String = lamt.Split("=")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = ar(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = lamt
                                    End If
                                End If
                            Else
                                DGV_DisplayMonthWise.Rows.Add()
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = fd
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = vt
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = vn
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(6).Value = party
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(7).Value = nrm
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = PrtyGstin
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = GstRegType
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = StName
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = Pos

                                Dim ldgr, lamt As String
                                ldgr = ""
                                lamt = ""
                                Try
                                    ldgr = node.SelectSingleNode("LEDGERNAME").InnerText
                                    lamt = node.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = ldgr
                                If lamt.Contains("-") Then
                                    If lamt.Contains("=") Then
                                        Dim ar() As String = lamt.Split("=")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = ar(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = lamt.Replace("-", "")
                                    End If
                                Else
                                    If lamt.Contains("=") Then
                                        Dim ar() As String = lamt.Split("=")
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = ar(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = lamt
                                    End If
                                End If
                            End If
                            rcunt = rcunt + 1
                        Next
                    Catch ex As Exception
                    End Try

                Next

            Catch ex As Exception
                ' Any error escaping the voucher loop ends the run before a sheet is added. Rows
                ' already placed in the grid stay there until the next call clears them.
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                xlApp.ScreenUpdating = True
                Return
            End Try

            ' Both group columns depend on one query, so it runs when either box is ticked.
            ' Otherwise columns 8 and 9 stay empty and are removed later by header name.
            If Chk_MW_Trans_Parent.Checked = True Or Chk_MW_Trans_PriGrp.Checked = True Then
                Try
                    Dim cn As New OdbcConnection
                    Dim LedgerTable As New DataTable
                    Try
                        ' The DSN is chosen by process bitness: a 4-byte pointer means a 32-bit
                        ' process, an 8-byte pointer a 64-bit one. This matches the ODBC driver
                        ' that the process can load.
                        If IntPtr.Size = 4 Then
                            cn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            cn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception
                    End Try

                    Dim strSQL As String = ""
                    ' The column order matters, because the loop below reads the name from row(0),
                    ' the parent from row(1) and the primary group from row(2).
                    strSQL = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
                    ' If the connection cannot open, the Catch shows the error and the register
                    ' is still exported without group data.
                    Dim da As OdbcDataAdapter = Nothing
                    ' The Finally disposes the adapter and closes the connection however Fill
                    ' ends. An error then carries on to the Catch further down, which only shows a
                    ' message.
                    Try
                        cn.Open()
                        da = New OdbcDataAdapter(strSQL, cn)
                        da.Fill(LedgerTable)
                    Finally
                        If da IsNot Nothing Then da.Dispose()
                        cn.Close()
                        cn.Dispose()
                    End Try


                    ' Each ledger is compared with every grid row, case-insensitively through
                    ' LCase, so the cost grows as ledgers times rows. If two ledgers match the
                    ' same row, the later one in LedgerTable wins.
                    For Each row As DataRow In LedgerTable.Rows
                        For i = 0 To DGV_DisplayMonthWise.RowCount - 1
                            If LCase(row(0)) = LCase(DGV_DisplayMonthWise.Rows(i).Cells(1).Value) Then

                                DGV_DisplayMonthWise.Rows(i).Cells(8).Value = row(1)
                                DGV_DisplayMonthWise.Rows(i).Cells(9).Value = row(2)
                            End If
                        Next
                    Next
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try

            End If

            ' Both amount cells are reduced to digits and "." only. For example, "1,500.00 Dr"
            ' becomes "1500.00". Each Replace removes every copy of that character at once, and
            ' the loop walks the original text, so later removals do not disturb it. An empty
            ' value is left as it is.
            Try
                For i As Integer = 0 To DGV_DisplayMonthWise.Rows.Count - 1

                    If DGV_DisplayMonthWise.Rows(i).Cells(4).Value IsNot Nothing Then
                        DGV_DisplayMonthWise.Rows(i).Cells(4).Value = DGV_DisplayMonthWise.Rows(i).Cells(4).Value.ToString().Replace("-", "")
                        Dim s As String = DGV_DisplayMonthWise.Rows(i).Cells(4).Value
                        If s = Nothing Then
                        Else
                            For Each c As Char In s
                                Select Case c
                                    Case "0"c To "9"c, "."c
                                    Case Else
                                        s = s.Replace(c, String.Empty)
                                End Select
                            Next
                        End If

                        DGV_DisplayMonthWise.Rows(i).Cells(4).Value = s
                    End If

                    If DGV_DisplayMonthWise.Rows(i).Cells(5).Value IsNot Nothing Then
                        Dim s As String = DGV_DisplayMonthWise.Rows(i).Cells(5).Value
                        If s = Nothing Then
                        Else
                            For Each c As Char In s
                                Select Case c
                                    Case "0"c To "9"c, "."c
                                    Case Else
                                        s = s.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayMonthWise.Rows(i).Cells(5).Value = s
                    End If
                Next
            Catch ex As Exception

            End Try

            ' This alignment applies to the grid only; the sheet is aligned separately after the
            ' paste.
            DGV_DisplayMonthWise.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayMonthWise.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' Only the twelve MonthName values below set GFName. If none matches, or neither radio
            ' button is checked, GFName keeps whatever value it held before this call.
            If MonthName = "AllVch_April" Then
                If Rb_MW_Details.Checked Then
                    GFName = "SalesReg_Det_April"
                ElseIf Rb_MW_Summary.Checked Then
                    GFName = "SalesReg_Sum_April"
                End If
            ElseIf MonthName = "AllVch_May" Then
                If Rb_MW_Details.Checked Then
                    GFName = "SalesReg_Det_May"
                ElseIf Rb_MW_Summary.Checked Then
                    GFName = "SalesReg_Sum_May"
                End If
            ElseIf MonthName = "AllVch_June" Then
                If Rb_MW_Details.Checked Then
                    GFName = "SalesReg_Det_June"
                ElseIf Rb_MW_Summary.Checked Then
                    GFName = "SalesReg_Sum_June"
                End If
            ElseIf MonthName = "AllVch_July" Then
                If Rb_MW_Details.Checked Then
                    GFName = "SalesReg_Det_July"
                ElseIf Rb_MW_Summary.Checked Then
                    GFName = "SalesReg_Sum_July"
                End If
            ElseIf MonthName = "AllVch_August" Then
                If Rb_MW_Details.Checked Then
                    GFName = "SalesReg_Det_Aug"
                ElseIf Rb_MW_Summary.Checked Then
                    GFName = "SalesReg_Sum_Aug"
                End If
            ElseIf MonthName = "AllVch_September" Then
                If Rb_MW_Details.Checked Then
                    GFName = "SalesReg_Det_Sep"
                ElseIf Rb_MW_Summary.Checked Then
                    GFName = "SalesReg_Sum_Sep"
                End If
            ElseIf MonthName = "AllVch_October" Then
                If Rb_MW_Details.Checked Then
                    GFName = "SalesReg_Det_Oct"
                ElseIf Rb_MW_Summary.Checked Then
                    GFName = "SalesReg_Sum_Oct"
                End If
            ElseIf MonthName = "AllVch_November" Then
                If Rb_MW_Details.Checked Then
                    GFName = "SalesReg_Det_Nov"
                ElseIf Rb_MW_Summary.Checked Then
                    GFName = "SalesReg_Sum_Nov"
                End If
            ElseIf MonthName = "AllVch_December" Then
                If Rb_MW_Details.Checked Then
                    GFName = "SalesReg_Det_Dec"
                ElseIf Rb_MW_Summary.Checked Then
                    GFName = "SalesReg_Sum_Dec"
                End If
            ElseIf MonthName = "AllVch_January" Then
                If Rb_MW_Details.Checked Then
                    GFName = "SalesReg_Det_Jan"
                ElseIf Rb_MW_Summary.Checked Then
                    GFName = "SalesReg_Sum_Jan"
                End If
            ElseIf MonthName = "AllVch_February" Then
                If Rb_MW_Details.Checked Then
                    GFName = "SalesReg_Det_Feb"
                ElseIf Rb_MW_Summary.Checked Then
                    GFName = "SalesReg_Sum_Feb"
                End If
            ElseIf MonthName = "AllVch_March" Then
                If Rb_MW_Details.Checked Then
                    GFName = "SalesReg_Det_March"
                ElseIf Rb_MW_Summary.Checked Then
                    GFName = "SalesReg_Sum_march"
                End If
            End If

            ' An empty grid still gets its own sheet, named the same way, holding only "No Records
            ' Found". That way every requested month shows up in the workbook.
            If DGV_DisplayMonthWise.RowCount = 0 Then
                ' Passing Missing for Before and the active sheet for After places the new sheet
                ' right after the current one. The new sheet becomes active, and the rename below
                ' acts on it.
                xlApp.ActiveWorkbook.Worksheets.Add(Reflection.Missing.Value, xlApp.ActiveWorkbook.Sheets(xlApp.ActiveSheet.name))


                Dim SheetName As String = GFName
                Try

                    Dim lsoSheetName As String
                    ' The name is recorded in Ary_SelectedMonthNames only if ListOfSheetNames and
                    ' the rename both succeed. After a failure the sheet keeps its default name
                    ' and is not recorded.
                    lsoSheetName = ListOfSheetNames(SheetName)
                    xlApp.ActiveSheet.Name = lsoSheetName
                    Ary_SelectedMonthNames.Add(lsoSheetName)

                Catch ex As Exception

                End Try

                Try
                    ' This range is the whole grid of a modern worksheet, so every value on the
                    ' sheet is cleared.
                    xlApp.ActiveSheet.Range("A1:XFD1048576").Select()
                    xlApp.Selection.ClearContents()
                    xlApp.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    xlApp.ActiveSheet.Columns.Autofit()
                    xlApp.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
                EndProgressBar()
                Return
            End If

            xlApp.ActiveWorkbook.Worksheets.Add(Reflection.Missing.Value, xlApp.ActiveWorkbook.Sheets(xlApp.ActiveSheet.name))


            Dim Selected_Sheetname As String = GFName
            Try

                Dim lsoSheetName As String
                lsoSheetName = ListOfSheetNames(Selected_Sheetname)
                xlApp.ActiveSheet.Name = lsoSheetName
                Ary_SelectedMonthNames.Add(lsoSheetName)

            Catch ex As Exception
            End Try

            Try
                ' Delimiters runs before the paste, and any failure in it is ignored.
                Delimiters()
            Catch ex As Exception

            End Try


            ' Headers come from every grid column, including ones deleted later. Grid column i
            ' lands in sheet column i + 1, so grid columns 4 and 5 end up in sheet columns E and
            ' F.
            For i As Int32 = 0 To DGV_DisplayMonthWise.Columns.Count - 1
                xlApp.ActiveSheet.cells(1, i + 1) = DGV_DisplayMonthWise.Columns.Item(i).HeaderText.ToString
            Next

            Dim sht As Object = xlApp.ActiveSheet
            Dim sht_Valls As Object = Reflection.Missing.Value
            With sht
                ' The range is the single cell A1, and EntireRow widens it to the whole header
                ' row.
                .Range("A1", sht_Valls).EntireRow.Font.Bold = True
            End With

            ' Without headers, the copied text starts with data, and it is pasted from row 2 under
            ' the headers written above. SelectAll is needed because GetClipboardContent returns
            ' only the selected cells.
            DGV_DisplayMonthWise.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_DisplayMonthWise.SelectAll()
            Dim unicodeData As String = TryCast(DGV_DisplayMonthWise.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(unicodeData, TextDataFormat.UnicodeText)

            With sht
                ' The target's last column comes from ConvertToLetter(ColumnCount). Its last row
                ' is RowCount + 1 because row 1 holds the headers; for example, 120 grid rows end
                ' at row 121.
                .Range("A2:" + ConvertToLetter(DGV_DisplayMonthWise.ColumnCount) & (DGV_DisplayMonthWise.RowCount + 1), sht_Valls).Select()
                .Paste()
            End With
            ' The clipboard is emptied after the paste so the register text does not linger there.
            ' The sheet reference is not used again after releaseObject1.
            Clipboard.Clear()
            releaseObject1(sht)

            xlApp.ActiveSheet.Tab.ColorIndex = 33


            xlApp.ActiveSheet.columns.autofit

            xlApp.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            xlApp.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            xlApp.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

            ' Selecting row 2 before setting FreezePanes freezes the panes above it, so the header
            ' row stays in view while scrolling.
            xlApp.ActiveSheet.Rows(2).Select()
            xlApp.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            xlApp.ActiveSheet.cells(1, 1).select

            xlApp.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            xlApp.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            xlApp.ActiveSheet.Cells(1, 1).EntireRow.font.bold = True
            xlApp.ActiveSheet.columns.autofit

            ' Any used column wider than 80 after autofit is capped at 80 and set to wrap. Long
            ' narrations then grow in height instead of width.
            For j = 0 To xlApp.ActiveSheet.UsedRange.columns.count - 1
                xlApp.ActiveSheet.cells(1, j + 1).entirecolumn.select
                If (xlApp.Selection.ColumnWidth > 80) Then
                    xlApp.Selection.ColumnWidth = 80
                    xlApp.ActiveSheet.cells(1, j + 1).entirecolumn.WrapText = True
                End If
                xlApp.ActiveSheet.cells(1, j + 1).select
            Next

            ' E and F hold the two amount columns from grid columns 4 and 5. Each gets the Comma
            ' number style in its own Try, so a failure on one still lets the other be styled.
            Try
                xlApp.ActiveSheet.Columns("E:E").EntireColumn.Select()
                xlApp.Selection.Style = "Comma"
            Catch ex As Exception
            End Try

            Try
                xlApp.ActiveSheet.Columns("F:F").EntireColumn.Select()
                xlApp.Selection.Style = "Comma"
            Catch ex As Exception
            End Try

            xlApp.ActiveSheet.cells(1, 1).Select()

            ' Column A, which holds the date, and columns D to F are right-aligned. xlApp.Cells
            ' refers to the active sheet, which is the new one.
            Try
                xlApp.ActiveSheet.Range("A2").Select()
                xlApp.Selection.entirecolumn.select
                xlApp.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                xlApp.Cells(1, 4).entirecolumn.select
                xlApp.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                xlApp.Cells(1, 5).entirecolumn.select
                xlApp.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                xlApp.Cells(1, 6).entirecolumn.select
                xlApp.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                xlApp.Cells(1, 1).Select()
            Catch ex As Exception

            End Try
            FreezeHeaderRow()
            ' Details mode keeps every row. Summary mode deletes each row whose column E is blank.
            ' This must run before the column deletions below, which can shift other data into
            ' column E. If E has no blanks, SpecialCells throws and the Catch leaves the sheet as
            ' it is.
            If Rb_MW_Details.Checked = True Then
            ElseIf Rb_MW_Summary.Checked = True Then
                Try
                    xlApp.ActiveSheet.Columns("E").SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete
                Catch ex As Exception
                End Try
            End If

            Try
                xlApp.ActiveSheet.Cells.Select
                xlApp.ScreenUpdating = False
                ' Columns are checked from 25 down to 1, so deleting one does not shift a column
                ' that has not been checked yet. A column is matched by its exact header text from
                ' the grid.
                For i = 25 To 1 Step -1

                    If Chk_MW_Trans_PriGrp.Checked = False Then
                        If xlApp.ActiveSheet.Cells(1, i).Value = "PrimaryGroup" Then
                            xlApp.ActiveSheet.Columns(i).Select()
                            xlApp.Selection.Delete
                        End If
                    End If

                    If Chk_MW_Trans_Parent.Checked = False Then
                        If xlApp.ActiveSheet.Cells(1, i).Value = "Parent" Then
                            xlApp.ActiveSheet.Columns(i).Select()
                            xlApp.Selection.Delete
                        End If
                    End If

                    If Chk_MW_Narration.Checked = False Then
                        If xlApp.ActiveSheet.Cells(1, i).Value = "Narration" Then
                            xlApp.ActiveSheet.Columns(i).Select()
                            xlApp.Selection.Delete
                        End If
                    End If

                    If Chk_MW_PartyLedgerName.Checked = False Then
                        If xlApp.ActiveSheet.Cells(1, i).Value = "PartyName" Then
                            xlApp.ActiveSheet.Columns(i).Select()
                            xlApp.Selection.Delete
                        End If
                    End If

                    If Chk_MW_PartyGSTIN.Checked = False Then
                        If xlApp.ActiveSheet.Cells(1, i).Value = "PartyGSTIN" Then
                            xlApp.ActiveSheet.Columns(i).Select()
                            xlApp.Selection.Delete
                        End If
                    End If

                    If Chk_MW_GSTRegType.Checked = False Then
                        If xlApp.ActiveSheet.Cells(1, i).Value = "GST_Registration_Type" Then
                            xlApp.ActiveSheet.Columns(i).Select()
                            xlApp.Selection.Delete
                        End If
                    End If

                    If Chk_MW_StateName.Checked = False Then
                        If xlApp.ActiveSheet.Cells(1, i).Value = "State" Then
                            xlApp.ActiveSheet.Columns(i).Select()
                            xlApp.Selection.Delete
                        End If
                    End If

                    If Chk_MW_PlaceofSupply.Checked = False Then
                        If xlApp.ActiveSheet.Cells(1, i).Value = "Place_of_Supply" Then
                            xlApp.ActiveSheet.Columns(i).Select()
                            xlApp.Selection.Delete
                        End If
                    End If

                Next

            Catch ex As Exception

            End Try

            xlApp.Cells(1, 1).select

            EndProgressBar()

            Try
                ' The file exists only if the fallback parse wrote it. An error while deleting it
                ' is ignored.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            Try
                xlApp.Range("A1").Select()
                ' AutoFilter on the header cell switches filter drop-downs on for the block
                ' starting at A1 of the new sheet.
                xlApp.Selection.AutoFilter
            Catch ex As Exception

            End Try

            Try
                ' Both calls share one Try, so an error in HormoniseColName also skips
                ' HormoniseWorksheetName.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Try
                ' Cells A2 to E2 being empty means no data rows survived, for example after the
                ' summary deletion removed every row. The sheet is then reduced to the same "No
                ' Records Found" text used for an empty grid.
                If xlApp.ActiveSheet.Cells(2, 1).Value = Nothing And xlApp.ActiveSheet.Cells(2, 2).Value = Nothing And xlApp.ActiveSheet.Cells(2, 3).Value = Nothing And xlApp.ActiveSheet.Cells(2, 4).Value = Nothing And xlApp.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    xlApp.ActiveSheet.Range("A1:XFD1048576").Select()
                    xlApp.Selection.ClearContents()
                    xlApp.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    xlApp.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception

            End Try

            xlApp.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
            ' This catches errors from the stages not guarded above, such as adding the sheet or
            ' pasting. It ends the progress bar and reports the message, and the sheet built so
            ' far stays in the workbook.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
        End Try
    End Sub

End Class
