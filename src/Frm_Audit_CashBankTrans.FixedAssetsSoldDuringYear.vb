' Fetches, for each ledger in Ary_FixedAssetsSoldDuringYearLedgers, its vouchers dated 1 April to
' 31 March and lays their entries out on a new Excel worksheet. For each ledger, the name is
' escaped for XML and sent in a collection-export request read through Response_TallyRequest. The
' reply is then patched, parsed and added to DGV_CashDetails as one row per entry. Afterwards the
' amounts are cut down to digits and dots, and the grid is pasted through the clipboard into a
' sheet added after the active one. A filter on column F and a column delete then leave a single
' Amount column. Excel screen updating and alerts stay off until an exit turns them back on.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop.Excel
Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills grid columns 0 to 5 by index with date, ledger name, voucher type, voucher number,
    ''' amounts containing a minus sign, and all other amounts. The Excel steps near the end refer
    ''' to columns E and F, so they depend on this column order and on the grid having exactly six
    ''' columns.
    ''' </summary>
    Private Sub FixedAssetsSoldDuringYear()

        ' Both settings stay off through the whole run. Each Exit Sub below and the handler at the
        ' end turn them back on, so any new early return has to restore them too.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' A DataGridView that is bound to a data source does not allow its Rows collection to be
        ' cleared. The binding is removed first so that Rows.Clear works and unbound rows can be
        ' added by hand below.
        DGV_CashDetails.DataSource = Nothing
        DGV_CashDetails.Rows.Clear()
        ' Set only once the output worksheet exists. The outer handler reads it to decide whether
        ' EmpRow and the final filter and column clean-up still run after a failure.
        Dim SheetAdded As Boolean = False
        Try
            ' StartProgressBar1 runs once for the whole run. EndProgressBar runs after every
            ' ledger's request and again before each exit.
            StartProgressBar1()
            Dim CashText As String = Nothing
            ' RequestXML is a form-level field and Response_TallyRequest takes no argument. The
            ' request for each ledger is therefore placed in this field before that call rather
            ' than passed to it.
            RequestXML = Nothing
            ' Each entry is turned into text with ToString. An empty array skips the loop, leaves
            ' the grid with no rows, and leads straight to the "No Records Found" sheet.
            For Each gSearchClass As Object In Ary_FixedAssetsSoldDuringYearLedgers
                Ledger = gSearchClass.ToString
                ' Ledger goes between quotes inside CHILDOF, so "&" must become "&amp;" for the
                ' request to be valid XML. A double quote is dropped because it would close the
                ' quoted name. Accented letters are sent as decimal references, e.g. "â" (U+00E2 =
                ' 226) becomes "&#226;". Each check below runs in turn, so every listed
                ' character found in a given name is replaced.
                If Ledger.Contains("&") Then
                    ' The ampersand is escaped first on purpose. Every later replacement inserts
                    ' text that starts with "&#", and if this step ran after them it would turn,
                    ' say, "&#194;" into "&amp;#194;" and break the reference.
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                ' The quote is removed without notice, so a name such as A "B" Co is requested as
                ' A B Co.
                If Ledger.Contains(Chr(34)) Then
                    Try
                        Ledger = Ledger.Replace(Chr(34), "")
                    Catch ex As Exception

                    End Try

                End If
                ' Capital letters are handled first and lowercase forms after them. No replacement
                ' produces any of the letters checked later, so the order among these letter
                ' checks does not change the escaped name.
                If Ledger.Contains("Â") Then
                    Try
                        Ledger = Ledger.Replace("Â", "&#194;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ĉ") Then
                    Try
                        Ledger = Ledger.Replace("Ĉ", "&#264;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ê") Then
                    Try
                        Ledger = Ledger.Replace("Ê", "&#202;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ĝ") Then
                    Try
                        Ledger = Ledger.Replace("Ĝ", "&#284;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ĥ") Then
                    Try
                        Ledger = Ledger.Replace("Ĥ", "&#292;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Î") Then
                    Try
                        Ledger = Ledger.Replace("Î", "&#206;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ĵ") Then
                    Try
                        Ledger = Ledger.Replace("Ĵ", "&#308;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ô") Then
                    Try
                        Ledger = Ledger.Replace("Ô", "&#212;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ŝ") Then
                    Try
                        Ledger = Ledger.Replace("Ŝ", "&#348;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Û") Then
                    Try
                        Ledger = Ledger.Replace("Û", "&#219;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ŵ") Then
                    Try
                        Ledger = Ledger.Replace("Ŵ", "&#372;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ŷ") Then
                    Try
                        Ledger = Ledger.Replace("Ŷ", "&#374;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ẑ") Then
                    Try
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("â") Then
                    Try
                        Ledger = Ledger.Replace("â", "&#226;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĉ") Then
                    Try
                        Ledger = Ledger.Replace("ĉ", "&#265;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ê") Then
                    Try
                        Ledger = Ledger.Replace("ê", "&#234;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĝ") Then
                    Try
                        Ledger = Ledger.Replace("ĝ", "&#285;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĥ") Then
                    Try
                        Ledger = Ledger.Replace("ĥ", "&#293;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("î") Then
                    Try
                        Ledger = Ledger.Replace("î", "&#238;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĵ") Then
                    Try
                        Ledger = Ledger.Replace("ĵ", "&#309;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ô") Then
                    Try
                        Ledger = Ledger.Replace("ô", "&#244;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ŝ") Then
                    Try
                        Ledger = Ledger.Replace("ŝ", "&#349;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("û") Then
                    Try
                        Ledger = Ledger.Replace("û", "&#251;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ŵ") Then
                    Try
                        Ledger = Ledger.Replace("ŵ", "&#373;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ŷ") Then
                    Try
                        Ledger = Ledger.Replace("ŷ", "&#375;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ẑ") Then
                    Try
                        Ledger = Ledger.Replace("ẑ", "&#7825;")
                    Catch ex As Exception

                    End Try
                Else
                    Ledger = Ledger
                End If


                Try
                    ' Both options build the same envelope, so the radio buttons only decide
                    ' whether a request is built at all. If neither is checked, RequestXML keeps
                    ' the previous ledger's request, or Nothing on the first pass.
                    If Rb_TallyGateway.Checked Then
                        ' Asks for an XML export of the vouchers whose CHILDOF is the quoted
                        ' ledger name, limited by SVFROMDATE and SVTODATE written as
                        ' day/month/year text. For example, gReMinVal = 2022 and gReMaxVal = 2023
                        ' give "01/04/2022" to "31/03/2023". The parser below reads DATE,
                        ' VOUCHERTYPENAME, VOUCHERNUMBER, and the LEDGERNAME and AMOUNT of each
                        ' entry list from the reply.
                        RequestXML = "<ENVELOPE>" &
                               "<HEADER>" &
                               "<VERSION>1</VERSION>" &
                               "<TALLYREQUEST>Export</TALLYREQUEST>" &
                               "<TYPE>Collection</TYPE>" &
                               "<ID>Vouchers of Party</ID>" &
                               "</HEADER>" &
                               "<BODY>" &
                               "<DESC>" &
                                   "<STATICVARIABLES>" &
                                       "<EXPLODEFLAG>Yes</EXPLODEFLAG>" &
                                       "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                       "<SVFROMDATE TYPE=""Date"">" & Chr(34) & "01/04/" & gReMinVal & Chr(34) & "</SVFROMDATE>" &
                                       "<SVTODATE TYPE=""Date"">" & Chr(34) & "31/03/" & gReMaxVal & Chr(34) & "</SVTODATE>" &
                                   "</STATICVARIABLES>" &
                                "<TDL>" &
                                "<TDLMESSAGE>" &
                                "<COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" &
                                "<TYPE>VOUCHERS:LEDGER</TYPE>" &
                                "<CHILDOF>" & Chr(34) & Ledger & Chr(34) & "</CHILDOF>" &
                                        "<FETCH>" & "ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY" & "</FETCH>" &
                                "</COLLECTION>" &
                                "</TDLMESSAGE>" &
                                 "</TDL>" &
                                   "</DESC>" &
                               "</BODY>" &
                       "</ENVELOPE>"
                    ElseIf Rb_Custom.Checked Then
                        ' This is the same text as the gateway branch. A change to the request has
                        ' to be made in both places for the two options to stay alike.
                        RequestXML = "<ENVELOPE>" &
                                   "<HEADER>" &
                                   "<VERSION>1</VERSION>" &
                                   "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                   "<TYPE>Collection</TYPE>" &
                                   "<ID>Vouchers of Party</ID>" &
                                   "</HEADER>" &
                                   "<BODY>" &
                                   "<DESC>" &
                                       "<STATICVARIABLES>" &
                                           "<EXPLODEFLAG>Yes</EXPLODEFLAG>" &
                                           "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                           "<SVFROMDATE TYPE=""Date"">" & Chr(34) & "01/04/" & gReMinVal & Chr(34) & "</SVFROMDATE>" &
                                           "<SVTODATE TYPE=""Date"">" & Chr(34) & "31/03/" & gReMaxVal & Chr(34) & "</SVTODATE>" &
                                       "</STATICVARIABLES>" &
                                    "<TDL>" &
                                    "<TDLMESSAGE>" &
                                    "<COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" &
                                    "<TYPE>VOUCHERS:LEDGER</TYPE>" &
                                    "<CHILDOF>" & Chr(34) & Ledger & Chr(34) & "</CHILDOF>" &
                                        "<FETCH>" & "ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY" & "</FETCH>" &
                                    "</COLLECTION>" &
                                    "</TDLMESSAGE>" &
                                     "</TDL>" &
                                       "</DESC>" &
                                   "</BODY>" &
                           "</ENVELOPE>"
                    End If


                    CashText = Nothing
                    ' Any exception from this call reaches the handler below. That handler stops
                    ' the whole run, not just this ledger.
                    CashText = Response_TallyRequest()

                    Try
                        If Ledger.Contains("&#194;") Then
                            Try
                                ' If the reply is Nothing, Replace throws and the empty Catch
                                ' absorbs it. The Nothing check after the request then ends the
                                ' run.
                                CashText = CashText.Replace("?", "Â")
                            Catch ex As Exception

                            End Try
                            Try
                                CashText = CashText.Replace("�", "Â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                CashText = CashText.Replace("?", "Ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                CashText = CashText.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                CashText = CashText.Replace("?", "Ê")
                            Catch ex As Exception

                            End Try
                            Try
                                CashText = CashText.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                CashText = CashText.Replace("?", "Ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                CashText = CashText.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                CashText = CashText.Replace("?", "Ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                CashText = CashText.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                CashText = CashText.Replace("?", "Î")
                            Catch ex As Exception

                            End Try
                            Try
                                CashText = CashText.Replace("�", "Î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                CashText = CashText.Replace("?", "Ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                CashText = CashText.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                CashText = CashText.Replace("?", "Ô")
                            Catch ex As Exception

                            End Try
                            Try
                                CashText = CashText.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                CashText = CashText.Replace("?", "Ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                CashText = CashText.Replace("�", "Ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                CashText = CashText.Replace("?", "Û")
                            Catch ex As Exception

                            End Try
                            Try
                                CashText = CashText.Replace("�", "Û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                CashText = CashText.Replace("?", "Ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                CashText = CashText.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                CashText = CashText.Replace("?", "Ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                CashText = CashText.Replace("�", "Ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                CashText = CashText.Replace("?", "Ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                CashText = CashText.Replace("�", "Ẑ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                CashText = CashText.Replace("?", "â")
                            Catch ex As Exception

                            End Try
                            Try
                                CashText = CashText.Replace("�", "â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                CashText = CashText.Replace("?", "ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                CashText = CashText.Replace("�", "ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                CashText = CashText.Replace("?", "ê")
                            Catch ex As Exception

                            End Try
                            Try
                                CashText = CashText.Replace("�", "ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                CashText = CashText.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                CashText = CashText.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                CashText = CashText.Replace("?", "ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                CashText = CashText.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                CashText = CashText.Replace("?", "î")
                            Catch ex As Exception

                            End Try
                            Try
                                CashText = CashText.Replace("�", "î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                CashText = CashText.Replace("?", "ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                CashText = CashText.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                CashText = CashText.Replace("?", "ô")
                            Catch ex As Exception

                            End Try
                            Try
                                CashText = CashText.Replace("�", "ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                CashText = CashText.Replace("?", "ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                CashText = CashText.Replace("�", "ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                CashText = CashText.Replace("?", "û")
                            Catch ex As Exception

                            End Try
                            Try
                                CashText = CashText.Replace("�", "û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                CashText = CashText.Replace("?", "ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                CashText = CashText.Replace("�", "ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                CashText = CashText.Replace("?", "ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                CashText = CashText.Replace("�", "ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                CashText = CashText.Replace("?", "ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                CashText = CashText.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try
                        Else
                            CashText = CashText.Replace("?", "")
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    ' This exit abandons all remaining ledgers and writes no sheet, even when
                    ' earlier ledgers already filled the grid. The Excel settings are restored
                    ' here because the final restore at the end of the method is not reached.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                ' EndProgressBar runs once per ledger, after its request. The processThread
                ' message below then names the ledger whose vouchers are being parsed.
                EndProgressBar()
                ' The name shown here is the escaped form, e.g. "&amp;" for "&".
                WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' Comparing a String with Nothing using = is also True for an empty string. So a
                ' null or empty reply ends the whole method here, without writing the rows
                ' gathered from earlier ledgers.
                If CashText = Nothing Then
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End If

                Try
                    Dim input As String = CashText
                    ' Encoded CR/LF and &quot; are stripped before parsing, so multi-line
                    ' narrations come out joined and quotes inside values disappear. For example,
                    ' "Cash&#13;&#10;sale" reads as "Cashsale".
                    Dim re_1 As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim Text As String = re_1.Replace(input, "")
                    CashText = Text
                Catch ex As Exception

                End Try

                Try
                    ' Chr(5) is a control character that XML 1.0 does not allow, so the parse
                    ' below would reject it. Turning it into a space lets the text load.
                    CashText = CashText.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try

                Try
                    Dim Xmldoc As New XmlDocument()
                    Try
                        ' The reply is first parsed straight from memory. If that throws, the text
                        ' is passed to GetNewXMLFile and test_Db.XML under pfFolderPath is loaded
                        ' instead. If that load also fails, the ledger-level handler reports this
                        ' ledger and the loop moves on to the next.
                        Xmldoc.Load(New StringReader(CashText))
                    Catch ex As Exception
                        GetNewXMLFile(CashText)
                        Xmldoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    ' Only VOUCHER elements at this absolute path are read. A reply laid out
                    ' differently yields no nodes and adds no rows for this ledger.
                    Dim nodes As XmlNodeList = Xmldoc.DocumentElement.SelectNodes( _
               "/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    For Each node As XmlNode In nodes

                        Dim EntDate As String = ""
                        Dim VchType As String = ""
                        Dim VchNum As String = ""
                        Dim TextDate As String = Nothing
                        ' A missing element makes SelectSingleNode return Nothing and InnerText
                        ' throw, and the three reads share one Try. So one missing element also
                        ' skips the reads after it: without VOUCHERTYPENAME, both type and number
                        ' stay empty even when VOUCHERNUMBER exists.
                        Try
                            EntDate = node.SelectSingleNode("DATE").InnerText
                            VchType = node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            VchNum = node.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception

                        End Try

                        Try
                            If EntDate Is Nothing And EntDate = "" Then

                            Else
                                ' DATE is read as yyyyMMdd text. For "20230415", Substring(6,2) =
                                ' "15", Substring(4,2) = "04" and Substring(0,4) = "2023", and the
                                ' next line overwrites the CDate result with "15 " &
                                ' getMonthName("04") & " 2023". If CDate rejects "15/04/2023"
                                ' under the current culture, the handler builds that same string,
                                ' so the output does not depend on the conversion.
                                TextDate = CDate(EntDate.Substring(6, 2) & "/" & EntDate.Substring(4, 2) & "/" & EntDate.Substring(0, 4))

                                TextDate = EntDate.Substring(6, 2) & " " & getMonthName(EntDate.Substring(4, 2)) & " " & EntDate.Substring(0, 4)

                            End If
                        Catch ex As Exception
                            ' If DATE is empty or shorter than eight characters, Substring throws
                            ' again here. The exception leaves the voucher loop and goes to the
                            ' ledger-level handler, so this ledger's remaining vouchers are not
                            ' read.
                            TextDate = EntDate.Substring(6, 2) & " " & getMonthName(EntDate.Substring(4, 2)) & " " & EntDate.Substring(0, 4)

                        End Try
                        Try
                            DGV_CashDetails.Refresh()
                            ' Setting ColumnCount to 6 creates the six unbound columns that the
                            ' cell indexes below rely on. Later calls with the same value leave
                            ' the existing columns as they are.
                            DGV_CashDetails.ColumnCount = 6
                        Catch ex As Exception

                        End Try


                        ' Each voucher starts with one new row holding its date, type and number.
                        ' The first ledger entry found below fills that row's name and amount
                        ' cells instead of adding a row.
                        DGV_CashDetails.Rows.Add()
                        DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(0).Value = TextDate
                        DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(2).Value = VchType
                        DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(3).Value = VchNum

                        'Debit Entries

                        Dim DebitNodes As XmlNodeList = node.SelectNodes("LEDGERENTRIES.LIST")
                        ' noCt counts entries across all three entry lists of this voucher, not
                        ' per list. Only the entry seen while it is 0 reuses the voucher's first
                        ' row, and each later entry adds a row that repeats the date, type and
                        ' number. Example: no LEDGERENTRIES.LIST and three ALLLEDGERENTRIES.LIST
                        ' give three rows, the first in the existing row and two added.
                        Dim noCt As Integer = 0
                        For Each DebitNode As XmlNode In DebitNodes
                            Dim Particulars As String = ""
                            Dim Amount As String = ""

                            If noCt = 0 Then
                                Try
                                    ' If LEDGERNAME is missing, AMOUNT is not read either. The row
                                    ' then gets an empty name and an empty amount, and the amount
                                    ' lands in column 5 because "" contains no "-".
                                    Particulars = DebitNode.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount = DebitNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(1).Value = Particulars
                                ' The sign decides the column: text containing "-" goes to column
                                ' 4 with the sign dropped, and all other text goes to column 5.
                                ' When the text holds "=", only the part after the first "=" is
                                ' kept and the rupee prefix is removed. For example, "... = -₹
                                ' 800" gives strMult(1) = " -₹ 800", which becomes " 800"; the
                                ' digit filter after the ledger loop later drops the space.
                                If Amount.Contains("-") Then
                                    If Amount.Contains("=") Then
                                        Dim strMult() = Amount.Split("=")
                                        DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(4).Value = strMult(1).Replace("-₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(4).Value = Amount.Replace("-", "")
                                    End If
                                Else
                                    If Amount.Contains("=") Then
                                        Dim strMult() = Amount.Split("=")
                                        ' Here the prefix removed is " ₹ " with a leading space.
                                        ' So "=₹ 800" keeps "₹ 800" at this step, and the digit
                                        ' filter after the loop later turns it into "800".
                                        DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(5).Value = strMult(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(5).Value = Amount
                                    End If
                                End If
                            Else

                                Try
                                    DGV_CashDetails.Refresh()
                                    DGV_CashDetails.ColumnCount = 6
                                Catch ex As Exception

                                End Try

                                ' Every entry after the first gets its own row, which again
                                ' carries the voucher's date, type and number.
                                DGV_CashDetails.Rows.Add()
                                DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(0).Value = TextDate
                                DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(2).Value = VchType
                                DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(3).Value = VchNum

                                Dim LedName As String = ""
                                Dim LedAmt As String = ""
                                Try
                                    LedName = DebitNode.SelectSingleNode("LEDGERNAME").InnerText
                                    LedAmt = DebitNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(1).Value = LedName
                                If LedAmt.Contains("-") Then
                                    If LedAmt.Contains("=") Then
                                        Dim strMult() = LedAmt.Split("=")
                                        DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(4).Value = strMult(1).Replace("-₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(4).Value = LedAmt.Replace("-", "")
                                    End If
                                Else
                                    If LedAmt.Contains("=") Then
                                        Dim strMult() = LedAmt.Split("=")
                                        DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(5).Value = strMult(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(5).Value = LedAmt
                                    End If
                                End If

                            End If

                            noCt = noCt + 1

                        Next


                        'All ledger Entries
                        Try
                            ' This list is read after LEDGERENTRIES.LIST and continues the same
                            ' counter. If the first list had any entries, every entry here adds a
                            ' new row.
                            Dim nodesll As XmlNodeList = node.SelectNodes("ALLLEDGERENTRIES.LIST")

                            For Each nodell As XmlNode In nodesll
                                If noCt = 0 Then
                                    Dim Particulars As String = ""
                                    Dim Amount As String = ""
                                    Try
                                        Particulars = nodell.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount = nodell.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(1).Value = Particulars
                                    If Amount.Contains("-") Then
                                        If Amount.Contains("=") Then
                                            Dim strMult() = Amount.Split("=")
                                            DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(4).Value = strMult(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(4).Value = Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Amount.Contains("=") Then
                                            Dim strMult() = Amount.Split("=")
                                            DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(5).Value = strMult(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(5).Value = Amount
                                        End If

                                    End If
                                Else

                                    Try
                                        DGV_CashDetails.Refresh()
                                        DGV_CashDetails.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try

                                    DGV_CashDetails.Rows.Add()
                                    DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(0).Value = TextDate
                                    DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(2).Value = VchType
                                    DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(3).Value = VchNum

                                    Dim LedName As String = ""
                                    Dim LedAmt As String = ""
                                    Try
                                        LedName = nodell.SelectSingleNode("LEDGERNAME").InnerText
                                        LedAmt = nodell.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(1).Value = LedName
                                    If LedAmt.Contains("-") Then
                                        If LedAmt.Contains("=") Then
                                            Dim strMult() = LedAmt.Split("=")
                                            DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(4).Value = strMult(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(4).Value = LedAmt.Replace("-", "")
                                        End If
                                    Else
                                        If LedAmt.Contains("=") Then
                                            Dim strMult() = LedAmt.Split("=")
                                            DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(5).Value = strMult(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(5).Value = LedAmt
                                        End If

                                    End If

                                End If

                                noCt = noCt + 1

                            Next
                        Catch ex As Exception

                        End Try

                        Try
                            ' Ledger allocations nested inside inventory entries are read last and
                            ' continue noCt. The path selects every ACCOUNTINGALLOCATIONS.LIST
                            ' under every ALLINVENTORYENTRIES.LIST of the voucher.
                            Dim invdebitNodes As XmlNodeList = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each invDebitNode As XmlNode In invdebitNodes
                                If noCt = 0 Then
                                    Dim Particulars As String = ""
                                    Dim Amount As String = ""
                                    Try
                                        Particulars = invDebitNode.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount = invDebitNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(1).Value = Particulars
                                    If Amount.Contains("-") Then
                                        If Amount.Contains("=") Then
                                            Dim strMult() = Amount.Split("=")
                                            DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(4).Value = strMult(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(4).Value = Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Amount.Contains("=") Then
                                            Dim strMult() = Amount.Split("=")
                                            DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(5).Value = strMult(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(5).Value = Amount
                                        End If

                                    End If
                                Else

                                    Try
                                        DGV_CashDetails.Refresh()
                                        DGV_CashDetails.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try

                                    DGV_CashDetails.Rows.Add()
                                    DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(0).Value = TextDate
                                    DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(2).Value = VchType
                                    DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(3).Value = VchNum

                                    Dim LedName As String = ""
                                    Dim LedAmt As String = ""
                                    Try
                                        LedName = invDebitNode.SelectSingleNode("LEDGERNAME").InnerText
                                        LedAmt = invDebitNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(1).Value = LedName
                                    If LedAmt.Contains("-") Then
                                        If LedAmt.Contains("=") Then
                                            Dim strMult() = LedAmt.Split("=")
                                            DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(4).Value = strMult(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(4).Value = LedAmt.Replace("-", "")
                                        End If
                                    Else
                                        If LedAmt.Contains("=") Then
                                            Dim strMult() = LedAmt.Split("=")
                                            DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(5).Value = strMult(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows((DGV_CashDetails.RowCount - 1)).Cells(5).Value = LedAmt
                                        End If

                                    End If

                                End If

                                noCt = noCt + 1

                            Next
                        Catch ex As Exception

                        End Try

                    Next
                Catch ex As Exception
                    ' Unlike a connection failure, a read failure is only reported. The outer loop
                    ' then goes on to the next ledger and keeps any rows already added for this
                    ' one.
                    MessageBox.Show("Transactions of " & Ledger & " could not be read: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try

            Next

            Try
                ' Each amount is reduced to digits and dots before export, so "₹ 1,23,456.00"
                ' becomes "123456.00". For Each walks the string as it was when the loop began,
                ' because reassigning Amt does not change the string being enumerated. Each
                ' Replace removes every copy of that character at once.
                For i = 0 To DGV_CashDetails.Rows.Count - 1
                    If Not DGV_CashDetails.Rows(i).Cells(4).Value Is Nothing Then
                        DGV_CashDetails.Rows(i).Cells(4).Value = DGV_CashDetails.Rows(i).Cells(4).Value.ToString().Replace("-", "")
                        Dim Amt As String = DGV_CashDetails.Rows(i).Cells(4).Value
                        ' Amt = Nothing is also True for "", so empty text skips the filter and is
                        ' written back unchanged.
                        If Not Amt = Nothing Then

                            For Each s As Char In Amt
                                Select Case s
                                    Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                        Exit Select
                                    Case Else
                                        Amt = Amt.Replace(s, String.Empty)
                                End Select
                            Next

                        End If


                        DGV_CashDetails.Rows(i).Cells(4).Value = Amt

                    End If

                    ' Column 5 goes through the same character filter, without the separate
                    ' minus-sign removal done for column 4.
                    If Not DGV_CashDetails.Rows(i).Cells(5).Value Is Nothing Then
                        Dim Amt As String = DGV_CashDetails.Rows(i).Cells(5).Value
                        If Not Amt = Nothing Then

                            For Each s As Char In Amt
                                Select Case s
                                    Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                        Exit Select
                                    Case Else
                                        Amt = Amt.Replace(s, String.Empty)
                                End Select
                            Next

                        End If


                        DGV_CashDetails.Rows(i).Cells(5).Value = Amt
                    End If
                Next
            Catch ex As Exception

            End Try

            ' This alignment applies only to the grid's own display. The Excel columns are aligned
            ' separately after the paste.
            DGV_CashDetails.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_CashDetails.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' With no rows at all, a sheet is still added, holding only the "No Records Found"
            ' text.
            If DGV_CashDetails.RowCount = 0 Then
                EndProgressBar()

                Try
                    ' Before is left out and After is the active sheet, so the new sheet goes
                    ' directly after it. The new sheet becomes the active sheet that the following
                    ' lines address.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim Name As String = GFName
                    Try
                        ' The sheet name is "Vch_" plus what ListOfSheetNames returns for GFName.
                        ' If the rename throws, for instance because that name is already taken in
                        ' the workbook, the sheet keeps Excel's default name and the run
                        ' continues.
                        SheetFileName = ListOfSheetNames(Name)
                        Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                    Catch ex As Exception

                    End Try

                    ' XFD and 1048576 are the last column and the last row of a worksheet, so this
                    ' selects and clears the whole sheet. The bold setting below applies to that
                    ' whole selection, which includes A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True

                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                ' Returning here skips EmpRow and the filter and column steps at the end of the
                ' method.
                Exit Sub

            Else

                ' Unlike the empty case, this Add has no inner Try. A failure here reaches the
                ' outer handler with SheetAdded still False, which ends the method.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                SheetAdded = True
                Dim Name As String = GFName
                Try
                    SheetFileName = ListOfSheetNames(Name)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName

                Catch ex As Exception

                End Try

                Try
                    Delimiters()
                Catch ex As Exception

                End Try


                ''Copy the headers
                For i As Integer = 0 To DGV_CashDetails.Columns.Count - 1 Step 1
                    ' Row 1 gets one header per grid column, so six columns fill A1:F1, matching
                    ' the E and F references used later.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).value = DGV_CashDetails.Columns(i).HeaderText.ToString()

                Next i

                Dim objXLWs As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                Dim rng As Object = objXLWs
                ' rng is the worksheet itself. Range with a missing second argument addresses A1
                ' alone, and EntireRow makes all of row 1 bold.
                rng.Range("A1", misValue).EntireRow.Font.Bold = True

                ''Copy the rows

                DGV_CashDetails.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                ' Copying without header text keeps the grid headers out of the pasted block,
                ' since row 1 already holds them. SelectAll marks every cell so the whole grid is
                ' copied.
                DGV_CashDetails.SelectAll()


                ' GetClipboardContent returns the selected cells in several formats. Its
                ' UnicodeText form separates cells with tabs and puts each row on its own line,
                ' which Excel splits into cells on Paste. Putting it on the clipboard replaces
                ' whatever the user had copied there.
                Dim dataObj As DataObject = DGV_CashDetails.GetClipboardContent()
                Dim dataText As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(dataText, TextDataFormat.UnicodeText)

                ' The data is pasted at A3, which leaves row 2 empty between the headers and the
                ' first voucher row.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()

                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                rng = Nothing
                releaseObject1(objXLWs)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

                ' FreezePanes freezes the rows above the selected row. Selecting row 2 therefore
                ' keeps the header row in view while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' Any column still wider than 80 after AutoFit is capped at 80 and set to wrap, so
                ' long text grows the row height instead of the width.
                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.usedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                Next
                ' This runs after the left alignment given to column A above, so column A ends up
                ' right-aligned, along with columns D, E and F.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Catch ex As Exception

                End Try
                Try
                    ' E and F hold the two amount columns and get Excel's built-in Comma style.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                EndProgressBar()
                Try
                    ' The fallback XML file is deleted only on this path. Runs that end at an
                    ' earlier exit leave it in place.
                    If IO.File.Exists(pfFolderPath &
                            "\WINCER\T_CAAT\test_Db.XML") Then
                        IO.File.Delete(pfFolderPath &
                                "\WINCER\T_CAAT\test_Db.XML")
                    End If
                Catch ex As Exception

                End Try

                FreezeHeaderRow()
                Try
                    HormoniseColName()
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            End If
        Catch ex As Exception
            ' The steps after this handler run only when the new sheet was added before the failure.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            If Not SheetAdded Then Exit Sub
        End Try

        Try
            ' EmpRow runs both after a completed sheet and after a failure that the outer handler
            ' caught once the sheet had been added.
            EmpRow()
        Catch ex As Exception

        End Try

        ' UsedRange starts at row 1 because of the headers, so its row count is the last used row.
        ' For example, headers plus data pasted into rows 3 to 12 give lrow = 12, unless EmpRow
        ' has changed the rows.
        Dim lrow As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count)
        Try
            ' Alerts are switched off again because the outer handler may already have turned them
            ' back on before the code reaches this point.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Globals.ThisAddIn.Application.Selection.AutoFilter()

            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & lrow & "").Select()
            ' Field 6 is column F, and Criteria1 "=" matches blank cells, so the filter shows the
            ' rows with nothing in F. The selection of rows 2 to lrow is then deleted, and
            ' ShowAllData clears the filter again.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$F$" & lrow & "").AutoFilter(Field:=6, Criteria1:="=")

            Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            ' Deleting column E removes the amounts that carried a minus sign and shifts column F
            ' into E. E1 is then headed "Amount".
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()

            Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
            ' FormulaR1C1 given plain text simply writes that text into the cell.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Amount"

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception

        End Try

        ' This final restore is reached after the normal path and after a caught failure once the
        ' sheet had been added.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

End Class
