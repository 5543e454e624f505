' Fetches voucher data for each ledger or group name the user ticks, sends one export request per
' name to the Tally server, and writes the collected rows onto a new Excel worksheet.
' Monthly_LedgerWiseTransactions picks one of three branches by radio button, and each branch
' reads names from its own checked list. For every name it escapes the text for XML, builds the
' request in the RequestXML field, patches characters in responseFromTallyServer, then calls
' HttpReplace and Optimise_Code4. After the loop, Optimise_Code5 runs once, and the row count of
' DGV_DisplayMonthWise decides between listing names in Dgv_NoRecordLedger1 and copying the grid
' onto the sheet through the clipboard. The branches share form-level fields such as Ledger,
' Tr_Led, SelectedVoucher2, SheetFileName and the two status flags, so the calls made between
' steps see whatever values were set last.
Imports Newtonsoft.Json.Linq
Imports System.Net.Http
Imports System.Xml
Imports System.Xml.XPath
Imports System.Management
Imports System.Drawing.Printing
Imports Microsoft.Office.Tools.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Win32
Imports Microsoft.Office.Interop
Imports System.Net.Mail
Imports System.Net.Mime.MediaTypeNames
Partial Public Class Frm_BillWiseTrans
    Inherits Form
    ''' <summary>The running add-in, which this class's code reads as ThisAddIn.Application.</summary>
    Private Shared ReadOnly Property ThisAddIn As ThisAddIn
        Get
            ' The property is Shared and reads Globals.ThisAddIn on every access, so each
            ' ThisAddIn.Application call below goes through the add-in object as it stands at that
            ' moment rather than through a copy held by the form.
            Return Globals.ThisAddIn
        End Get
    End Property

    ''' <summary>
    ''' Runs one of three near-identical branches, chosen by Rb_Ledger1, Rb_Group1 and
    ''' Rb_Mon_Contains and tested in that order, so only the first checked button counts. If none
    ''' is checked, the method only clears the grid and calls EndProgressBar. It returns nothing.
    ''' Its results are the grid contents, Dgv_NoRecordLedger1 rows, an added worksheet and several
    ''' form fields.
    ''' </summary>
    Private Sub Monthly_LedgerWiseTransactions()
        ' Clearing happens first, so the row count tested after the loop reflects only this run.
        ' Rows left from an earlier run would otherwise send the method down the sheet-building
        ' path even when no ledger returned anything.
        DGV_DisplayMonthWise.Rows.Clear()

        ' Ledger branch. The names come from the checked items of Chk_SelectLedger1.
        If Rb_Ledger1.Checked = True Then
            ThisAddIn.Application.ScreenUpdating = False                             'XL Screen update OFF
            ' With alerts off, Excel takes the default answer to any prompt instead of stopping to
            ' wait for the user during the sheet, paste and formatting steps below.
            ThisAddIn.Application.DisplayAlerts = False

            ' Any exception that no inner handler catches lands in the catch at the end of this
            ' branch. That catch shows ex.Message and skips every remaining step, including
            ' Optimise_Code6.
            Try
                ' When Rb_Ext_All1 is checked, no voucher types are gathered. When neither
                ' Rb_Ext_All1 nor Rb_Ext_Select1 is checked, the gathering is skipped as well, and
                ' the method goes straight on to the requests.
                If Rb_Ext_All1.Checked = True Then
                Else

                    If Rb_Ext_Select1.Checked = True Then
                        ' Walks every item by index and keeps only the checked ones. The order
                        ' added therefore follows the checklist order, not the order in which the
                        ' user ticked the boxes.
                        For i As Integer = 0 To Chk_Ext_VchType1.Items.Count - 1
                            If Chk_Ext_VchType1.GetItemChecked(i) Then
                                ' Entries are only appended here. Any entries already in
                                ' SelectedVoucher2 stay alongside the new ones, and this method
                                ' does not read the list again after the count check.
                                SelectedVoucher2.Add(Chk_Ext_VchType1.Items(i).ToString())
                            End If
                        Next

                        ' The check uses the count of the whole list after appending. Returning
                        ' here sends no request, and the grid is left as cleared above.
                        If SelectedVoucher2.Count = 0 Then
                            MessageBox.Show("Please Select any voucher type to perform.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Return
                        End If
                    End If
                End If
                ' Both fields are reset before the loop, so nothing from an earlier call is
                ' carried into the first name's request or response.
                responseFromTallyServer = Nothing
                RequestXML = Nothing

                ' Each checked name goes through escaping, request, response patching and
                ' Optimise_Code4 before the next one starts. A connection error returns from the
                ' method, so names after the failing one are never requested.
                For Each item In Chk_SelectLedger1.CheckedItems

                    ' From here on, Ledger is rewritten with XML escapes for the request. Tr_Led
                    ' keeps the name exactly as it appears in the list.
                    Ledger = item.ToString
                    Tr_Led = Ledger

                    ' The name sits inside an XML element, where a bare & begins an entity
                    ' reference. Writing it as &amp; keeps it as a literal ampersand in the
                    ' request.
                    If Ledger.Contains("&") Then
                        Try
                            ' This must run before the numeric character references below are
                            ' added. If it ran afterwards, it would also turn the & inside each
                            ' reference into &amp;, and "&#194;" would reach the server as the
                            ' literal text "&amp;#194;".
                            Ledger = Ledger.Replace("&", "&amp;")
                        Catch ex As Exception

                        End Try
                    End If
                    If Ledger.Contains("'") Then
                        Try
                        Catch ex As Exception

                        End Try
                    End If
                    ' Double quotes are dropped rather than escaped, because the request places
                    ' the name between double quotes inside CHILDOF. For example, the name A "B"
                    ' Traders is requested as "A B Traders", so the server is asked for that
                    ' spelling.
                    If Ledger.Contains("""") Then
                        Try
                            Ledger = Ledger.Replace("""", "")
                        Catch ex As Exception

                        End Try
                    End If
                    ' From here on, each listed accented capital letter and then each listed
                    ' accented small letter is written as a decimal numeric character reference
                    ' (&#n;), using the number on its line. Each If runs Replace only when the
                    ' letter is present, and Replace swaps every occurrence.
                    If Ledger.Contains("Â") Then
                        Try
                            ' A name containing Â ends up with &#194; at each place where Â stood.
                            ' The ElseIf chain after the request looks for this exact text, so the
                            ' letter and the reference must stay paired the same way in both
                            ' places.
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
                    ' Any letter added to this list also needs a matching case in the chain after
                    ' the request. Without one, a name holding only that letter falls to the final
                    ' Else, and every ? in its response is deleted.
                    If Ledger.Contains("Ẑ") Then
                        Try
                            Ledger = Ledger.Replace("Ẑ", "&#7824;")
                        Catch ex As Exception

                        End Try
                    End If
                    ' The small letters follow the capitals. The chain after the request tests the
                    ' references in the same order, capitals first.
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

                        ' Only StartingYear, EndingYear and the escaped Ledger change between
                        ' requests. They are joined into the envelope as they are, so the two date
                        ' fields must already be text that the server accepts for a Date. The
                        ' collection asks for vouchers that are children of the quoted name, with
                        ' the fields listed in FETCH.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><SVFROMDATE TYPE=""Date"">" + StartingYear + "</SVFROMDATE><SVTODATE TYPE=""Date"">" + EndingYear + "</SVTODATE><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>" + """" + Ledger + """" + "</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                        ' Resetting first means that if Response_TallyRequest throws, the field
                        ' holds nothing from the previous name when the catch below takes over.
                        responseFromTallyServer = Nothing
                        ' The call takes no arguments. RequestXML, set two lines up, is the only
                        ' request this method builds for it, so it must be assigned before this
                        ' call.
                        responseFromTallyServer = Response_TallyRequest()
                        Try
                            If Ledger.Contains("&#194;") Then
                                Try
                                    ' This replaces every ? in the whole response, not only the
                                    ' ones inside the name. A ? anywhere else in the returned
                                    ' data, such as in a narration, becomes Â as well.
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Â")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Â")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#264;") Then
                                Try
                                    ' Same pair of passes as the Â case, for a name whose first
                                    ' matched reference is the one for Ĉ.
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Ĉ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Ĉ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#202;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Ê")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Ê")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#284;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Ĝ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Ĝ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#292;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Ĥ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Ĥ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#206;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Î")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Î")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#308;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Ĵ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Ĵ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#212;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Ô")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Ô")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#348;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Ŝ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Ŝ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#219;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Û")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Û")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#372;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Ŵ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Ŵ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#374;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Ŷ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Ŷ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#7824;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Ẑ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Ẑ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#226;") Then
                                Try
                                    ' The small-letter cases begin here. They are reached only
                                    ' when no capital-letter reference was found in the name.
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "â")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "â")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#265;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "ĉ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "ĉ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#234;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "ê")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "ê")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#285;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "ĝ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "ĝ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#293;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "ĥ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "ĥ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#238;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "î")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "î")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#309;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "ĵ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "ĵ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#244;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "ô")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "ô")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#349;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "ŝ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "ŝ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#251;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "û")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "û")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#373;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "ŵ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "ŵ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#375;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "ŷ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "ŷ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#7825;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "ẑ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "ẑ")
                                Catch ex As Exception

                                End Try
                            Else
                                responseFromTallyServer = responseFromTallyServer.Replace("?", "")
                            End If
                        Catch ex As Exception

                        End Try

                        Try
                            ' Failures inside HttpReplace are swallowed here, so the flow goes on
                            ' with the steps after this Try for the current name.
                            HttpReplace()
                        Catch ex As Exception

                        End Try

                    Catch ex As Exception                                       ' Error handling for any other unrecognised error
                        ' Only exceptions from building and sending the request reach this
                        ' handler, because the inner Try blocks swallow their own failures.
                        EndProgressBar()
                        ' Whatever earlier names added to DGV_DisplayMonthWise stays there, and no
                        ' worksheet is created for this run.
                        MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' Return, not Exit For: the rest of the loop, Optimise_Code5 and all the
                        ' sheet steps are skipped.
                        Return

                    End Try

                    Try
                        ' Runs for every name whose request did not throw, in addition to the call
                        ' inside the Try above.
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                    ' Called on every pass, so the progress bar is ended once for each name. On
                    ' the empty-result path it is ended again after the loop.
                    EndProgressBar()
                    ' Runs once per name, after its response has been patched. The Ledger, Tr_Led
                    ' and responseFromTallyServer fields hold this name's values only until the
                    ' next pass overwrites them.
                    Optimise_Code4()

                Next

                ' Runs once, after every checked name has been handled and before the row count is
                ' read.
                Optimise_Code5()
                ' Set on both paths below, before either path runs.
                GFName = "DayBook_Extract"
                ' This method adds no rows to DGV_DisplayMonthWise after clearing it. A count of
                ' zero therefore means that the calls made for each name and Optimise_Code5 left
                ' it empty. With no names checked, the loop never runs and this path is taken.
                If DGV_DisplayMonthWise.RowCount = 0 Then
                    ' The two flags are set as opposites on each path: "No" and "Yes" here, "Yes"
                    ' and "No" on the sheet path.
                    ShtReadyToAddStatus = "No"
                    Tr_Bal = "Yes"
                    EndProgressBar()
                    Try
                        ' The column count is set to three each time, and an error in doing so is
                        ' ignored. Only the first cell of each row added below is filled.
                        Dgv_NoRecordLedger1.ColumnCount = 3
                    Catch ex As Exception

                    End Try
                    Try

                        ' NoRecordLedger is read here but not filled by this method. One row is
                        ' appended per entry to whatever Dgv_NoRecordLedger1 already holds, so
                        ' three entries add three rows, each with its name in column 0.
                        For i As Integer = 0 To NoRecordLedger.Count - 1
                            Dgv_NoRecordLedger1.Rows.Add()
                            Dgv_NoRecordLedger1.Rows(Dgv_NoRecordLedger1.RowCount - 1).Cells(0).Value = NoRecordLedger(i)
                        Next
                    Catch ex As Exception

                    End Try

                Else

                    ' Sheet path: the grid has rows, so a worksheet is added and filled.
                    ShtReadyToAddStatus = "Yes"
                    Tr_Bal = "No"
                    ' Worksheets.Add, given the active sheet as its After argument, inserts the
                    ' new sheet directly after that sheet, and Excel makes the new sheet active.
                    ' Every step below works through ActiveSheet and relies on this.
                    Dim xlShtEmpDet = ThisAddIn.Application.ActiveWorkbook.Worksheets.Add((System.Reflection.Missing.Value), Globals.ThisAddIn.Application.ActiveWorkbook.Sheets((ThisAddIn.Application.ActiveSheet.name)), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value))
                    Dim Sratus = GFName

                    ' Excel throws when a sheet name is already used in the workbook, is longer
                    ' than 31 characters, or holds any of : \ / ? * [ ]. The retry appends "_" and
                    ' the current millisecond, 0 to 999. For example, if Monthly_ShtName is "Txn"
                    ' and that sheet exists, the new name is like "Txn_457". The retry has no
                    ' catch of its own. If it also fails, the outer handler ends the branch
                    ' with a message, and the new sheet keeps Excel's default name and receives no data.
                    Try

                        SheetFileName = Monthly_ShtName

                        ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                    Catch ex As Exception
                        SheetFileName = Monthly_ShtName & "_" & Now.Millisecond

                        ThisAddIn.Application.ActiveSheet.Name = SheetFileName

                    End Try
                    Try
                        ' Errors from Delimiters are ignored, and the header row is written
                        ' whether or not it succeeds.
                        Delimiters()
                    Catch ex As Exception

                    End Try
                    For x As Integer = 0 To DGV_DisplayMonthWise.Columns.Count - 1
                        ' Excel cells are 1-based, hence x + 1: grid column 0 goes to A1, column 1
                        ' to B1, and so on. Each header is a separate call to Excel, so a
                        ' 12-column grid makes 12 writes.
                        ThisAddIn.Application.ActiveSheet.cells(1, x + 1) = DGV_DisplayMonthWise.Columns(x).HeaderText.ToString
                    Next

                    ' xlSheet and oSheet point to the same sheet. oSheet is typed Object, so the
                    ' calls made through it are late-bound.
                    Dim xlSheet = ThisAddIn.Application.ActiveSheet
                    Dim oMissing As Object = System.Reflection.Missing.Value
                    Dim oSheet As Object
                    oSheet = xlSheet
                    ' Missing.Value fills the optional second argument of Range, so the range is
                    ' just A1. EntireRow then widens it to all of row 1, the header row.
                    oSheet.Range("A1", oMissing).EntireRow.Font.Bold = True 'Font Bold
                    ' Copying without header text keeps the headers out of the pasted block, since
                    ' row 1 already holds them from HeaderText.
                    DGV_DisplayMonthWise.ClipboardCopyMode =
    DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                    ' SelectAll must come before GetClipboardContent, which copies only the
                    ' selected cells.
                    DGV_DisplayMonthWise.SelectAll()

                    ' The UnicodeText form of DataGridView content separates cells with tabs and
                    ' rows with line breaks, and Excel splits that into cells when pasting.
                    ' TryCast yields Nothing instead of throwing when the data is not a String.
                    Dim clipboardData As String = TryCast(DGV_DisplayMonthWise.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

                    ' Clipboard calls need a single-threaded apartment thread, as the Windows
                    ' Forms UI thread is. Running this method on a worker thread makes SetText
                    ' throw. SetText also throws if clipboardData is Nothing or empty, and that
                    ' exception ends the branch through the outer handler with a message.
                    ' SetText replaces whatever the user had copied, and the Clear below leaves
                    ' the clipboard empty.
                    Clipboard.SetText(clipboardData, TextDataFormat.UnicodeText)

                    ' Paste with no destination writes into the current selection, so this Select
                    ' must come first. For 6 columns and 120 rows, if ConvertToLetter(6) gives F,
                    ' the selection is A2:F121, starting just under the header row.
                    oSheet.Range("A2:" & ConvertToLetter(DGV_DisplayMonthWise.ColumnCount) & DGV_DisplayMonthWise.RowCount + 1, oMissing).Select()
                    ' The data lands on the active sheet, which is the one added above.
                    oSheet.Paste()

                    Clipboard.Clear()

                    oSheet = Nothing
                    ' oSheet is cleared before releaseObject1 receives xlSheet. Every step after
                    ' this reaches the sheet again through ThisAddIn.Application.ActiveSheet and
                    ' does not use either variable.
                    releaseObject1(xlSheet)

                    ' Gives the new sheet's tab a fixed color index, so sheets made by this export
                    ' are marked the same way.
                    ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                    ' This first autofit sizes the columns to the pasted data. A second autofit
                    ' runs after the header formatting further down.
                    ThisAddIn.Application.ActiveSheet.columns.autofit()
                    ' UsedRange covers the header row and the pasted block, so every filled cell
                    ' is aligned to the top and left here. Later steps change this again for row 1
                    ' and for some columns.
                    ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    ' Column A is set to left here, but the alignment block at the end of this
                    ' branch sets it to right, and that later setting is the one that remains.
                    ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    ' FreezePanes freezes the rows above the selected one. Selecting row 2
                    ' therefore keeps row 1, the headers, visible while the user scrolls.
                    ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                    ' Freeze Panes at 2nd Row
                    ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                    ' Focus on A1
                    ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                    ' Centering row 1 comes after the sheet-wide left and top alignment, so the
                    ' headers override it.
                    ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

                    ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                    ' The second autofit measures the headers after their bold and centered
                    ' formatting, and before any width is capped.
                    ThisAddIn.Application.ActiveSheet.columns.autofit()

                    ' The upper bound is read once, when the loop starts. Each column is selected
                    ' so that its width can be read and set through Selection.
                    For i = 0 To ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                        ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select

                        ' Width cap: a column that autofits to 120 is set to 80 and made to wrap,
                        ' so its long cells grow taller instead of wider. A column of 80 or less
                        ' is left as autofit sized it.
                        If ThisAddIn.Application.Selection.ColumnWidth > 80 Then

                            ThisAddIn.Application.Selection.ColumnWidth = 80
                            ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                        End If
                        ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
                    Next
                    ' Errors in this alignment block are ignored, so the branch still reaches
                    ' Optimise_Code6.
                    Try

                        ' Selecting A2 and then its entire column selects the whole of column A.
                        ThisAddIn.Application.ActiveSheet.Range("A2").Select
                        ThisAddIn.Application.Selection.entirecolumn.select

                        ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        ' Application.Cells refers to the active sheet, so these steps select
                        ' columns D, E and F of the new sheet. Together with column A, these four
                        ' columns end up right-aligned, header cells included, over the earlier
                        ' left and centered settings.
                        ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                        ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                        ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                        ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        ' Leaves A1 selected when this branch finishes.
                        ThisAddIn.Application.Cells(1, 1).Select
                    Catch ex As Exception

                    End Try

                End If
                ' Runs on both paths. It is skipped if any step above throws, because the
                ' surrounding catch ends the branch with a message.
                Optimise_Code6()

            Catch ex As Exception
                ' Only ex.Message is shown. Any sheet already added stays in the workbook in
                ' whatever state it had reached.
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

        ElseIf Rb_Group1.Checked = True Then

            ' Group branch, reached only when Rb_Ledger1 is not checked. It runs the same steps as
            ' the ledger branch, with the same screen-updating and alert settings.
            ThisAddIn.Application.ScreenUpdating = False    'XL Screen update OFF
            ThisAddIn.Application.DisplayAlerts = False

            Try

                ' Voucher types are gathered under the same rule as in the ledger branch: only
                ' when Rb_Ext_Select1 is checked and Rb_Ext_All1 is not.
                If Rb_Ext_All1.Checked = True Then
                Else

                    If Rb_Ext_Select1.Checked = True Then
                        For i As Integer = 0 To Chk_Ext_VchType1.Items.Count - 1
                            If Chk_Ext_VchType1.GetItemChecked(i) Then
                                ' Appends to the same SelectedVoucher2 field that the ledger
                                ' branch uses. Only one branch runs per call, so it is filled by
                                ' this branch alone on this call.
                                SelectedVoucher2.Add(Chk_Ext_VchType1.Items(i).ToString())
                            End If
                        Next

                        ' With no type ticked, the method returns before any request is made for a
                        ' group.
                        If SelectedVoucher2.Count = 0 Then
                            MessageBox.Show("Please Select any voucher type to perform.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Return
                        End If
                    End If
                End If
                ' The request and response fields are reset so the first group starts without data
                ' from an earlier call.
                responseFromTallyServer = Nothing
                RequestXML = Nothing

                ' The names are taken from the checked items of Chk_Grpledger1. Each one goes into
                ' the same CHILDOF slot of the request that a ledger name uses in the first
                ' branch.
                For Each item In Chk_Grpledger1.CheckedItems
                    Ledger = item.ToString

                    ' Tr_Led keeps the group name as listed, while Ledger goes on to be escaped.
                    Tr_Led = Ledger

                    If Ledger.Contains("&") Then
                        Try
                            ' The & escape runs first for the same reason as in the ledger branch:
                            ' the numeric references added after it contain & and must not be
                            ' escaped again.
                            Ledger = Ledger.Replace("&", "&amp;")
                        Catch ex As Exception

                        End Try
                    End If
                    If Ledger.Contains("'") Then
                        Try
                        Catch ex As Exception

                        End Try
                    End If
                    If Ledger.Contains("""") Then
                        Try
                            ' Quotes are removed because the request wraps the name in double
                            ' quotes inside CHILDOF.
                            Ledger = Ledger.Replace("""", "")
                        Catch ex As Exception

                        End Try
                    End If
                    If Ledger.Contains("Â") Then
                        Try
                            ' The accented-letter references in this branch follow the same list
                            ' and order as the ledger branch. A change to one list needs the same
                            ' change here and in the third branch.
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
                            ' The small-letter references start here, in the same order that the
                            ' chain after the request tests them.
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

                        ' The envelope is identical to the one in the ledger branch. Only the
                        ' escaped group name in CHILDOF and the two year fields change from one
                        ' request to the next.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><SVFROMDATE TYPE=""Date"">" + StartingYear + "</SVFROMDATE><SVTODATE TYPE=""Date"">" + EndingYear + "</SVTODATE><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>" + """" + Ledger + """" + "</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                        responseFromTallyServer = Nothing
                        ' RequestXML holds this group's request when the call is made. A throw
                        ' here goes to the connection-error catch and ends the method.
                        responseFromTallyServer = Response_TallyRequest()

                        Try
                            If Ledger.Contains("&#194;") Then
                                Try
                                    ' Every ? in the response becomes Â, wherever it appears, not
                                    ' only inside the name.
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Â")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Â")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#264;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Ĉ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Ĉ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#202;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Ê")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Ê")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#284;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Ĝ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Ĝ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#292;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Ĥ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Ĥ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#206;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Î")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Î")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#308;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Ĵ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Ĵ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#212;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Ô")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Ô")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#348;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Ŝ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Ŝ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#219;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Û")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Û")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#372;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Ŵ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Ŵ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#374;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Ŷ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Ŷ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#7824;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Ẑ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Ẑ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#226;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "â")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "â")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#265;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "ĉ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "ĉ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#234;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "ê")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "ê")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#285;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "ĝ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "ĝ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#293;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "ĥ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "ĥ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#238;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "î")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "î")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#309;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "ĵ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "ĵ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#244;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "ô")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "ô")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#349;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "ŝ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "ŝ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#251;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "û")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "û")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#373;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "ŵ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "ŵ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#375;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "ŷ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "ŷ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#7825;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "ẑ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "ẑ")
                                Catch ex As Exception

                                End Try
                            Else
                                responseFromTallyServer = responseFromTallyServer.Replace("?", "")
                            End If
                        Catch ex As Exception

                        End Try
                        Try
                            ' Errors from HttpReplace are swallowed, and the per-group steps
                            ' continue.
                            HttpReplace()
                        Catch ex As Exception

                        End Try

                    Catch ex As Exception                                       ' Error handling for any other unrecognised error
                        ' Reached when building or sending the group's request throws. The
                        ' progress bar is ended before the message appears.
                        EndProgressBar()
                        MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' Leaves the method at once. Groups after this one, Optimise_Code5 and the
                        ' sheet steps do not run.
                        Return

                    End Try
                    Try
                        ' Runs again for each group whose request succeeded, after the call inside
                        ' the Try above.
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                    EndProgressBar()
                    ' Handles this group's patched response before the next pass overwrites the
                    ' shared fields.
                    Optimise_Code4()
                Next

                ' Runs once, after all checked groups, and before the grid's row count is tested.
                Optimise_Code5()
                GFName = "DayBook_Extract"
                ' No rows here means nothing added any for the checked groups. With no groups
                ' checked at all, the loop body never runs and this path is taken too.
                If DGV_DisplayMonthWise.RowCount = 0 Then
                    ShtReadyToAddStatus = "No"
                    Tr_Bal = "Yes"
                    EndProgressBar()
                    Try
                        ' Three columns are set on the no-record grid, and only column 0 is filled
                        ' with names below.
                        Dgv_NoRecordLedger1.ColumnCount = 3
                    Catch ex As Exception

                    End Try
                    Try

                        ' One row is added per entry in NoRecordLedger. For an empty list, the
                        ' loop does not run and no rows are added.
                        For i As Integer = 0 To NoRecordLedger.Count - 1
                            Dgv_NoRecordLedger1.Rows.Add()
                            Dgv_NoRecordLedger1.Rows(Dgv_NoRecordLedger1.RowCount - 1).Cells(0).Value = NoRecordLedger(i)
                        Next
                    Catch ex As Exception

                    End Try

                Else

                    ShtReadyToAddStatus = "Yes"
                    Tr_Bal = "No"
                    ' The new sheet is inserted after the active sheet and becomes the active one,
                    ' which is the sheet every later ActiveSheet call in this branch works on.
                    Dim xlShtEmpDet = ThisAddIn.Application.ActiveWorkbook.Worksheets.Add((System.Reflection.Missing.Value), Globals.ThisAddIn.Application.ActiveWorkbook.Sheets((ThisAddIn.Application.ActiveSheet.name)), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value))
                    Dim Sratus = GFName

                    ' A rejected name is retried with "_" and the current millisecond appended. A
                    ' second failure ends the branch through the outer handler, with a message.
                    Try

                        SheetFileName = Monthly_ShtName

                        ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                    Catch ex As Exception
                        SheetFileName = Monthly_ShtName & "_" & Now.Millisecond

                        ThisAddIn.Application.ActiveSheet.Name = SheetFileName

                    End Try
                    Try
                        ' As in the ledger branch, errors from Delimiters are ignored and the
                        ' header row is still written.
                        Delimiters()
                    Catch ex As Exception

                    End Try
                    For x As Integer = 0 To DGV_DisplayMonthWise.Columns.Count - 1
                        ' Grid column x goes to sheet column x + 1 in row 1, so the headers line
                        ' up with the block pasted from A2.
                        ThisAddIn.Application.ActiveSheet.cells(1, x + 1) = DGV_DisplayMonthWise.Columns(x).HeaderText.ToString
                    Next

                    Dim xlSheet = ThisAddIn.Application.ActiveSheet
                    Dim oMissing As Object = System.Reflection.Missing.Value
                    Dim oSheet As Object
                    oSheet = xlSheet
                    ' Bolds all of row 1, where the headers have just been written.
                    oSheet.Range("A1", oMissing).EntireRow.Font.Bold = True 'Font Bold
                    DGV_DisplayMonthWise.ClipboardCopyMode =
    DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                    DGV_DisplayMonthWise.SelectAll()

                    ' Only the cells selected by SelectAll are copied, as tab-separated text
                    ' without the header row.
                    Dim clipboardData As String = TryCast(DGV_DisplayMonthWise.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

                    ' This runs on the form's thread. A Nothing or empty string throws, and the
                    ' branch's outer catch then shows the message.
                    Clipboard.SetText(clipboardData, TextDataFormat.UnicodeText)

                    ' The selected range starts at A2 and spans ColumnCount columns and RowCount
                    ' rows. For 3 columns and 10 rows, if ConvertToLetter(3) gives C, it is
                    ' A2:C11.
                    oSheet.Range("A2:" & ConvertToLetter(DGV_DisplayMonthWise.ColumnCount) & DGV_DisplayMonthWise.RowCount + 1, oMissing).Select()
                    ' Pastes into the selection made on the line before, on the new sheet.
                    oSheet.Paste()

                    ' Clears the clipboard once the paste is done.
                    Clipboard.Clear()

                    oSheet = Nothing
                    ' Later steps reach the sheet again through ActiveSheet rather than through
                    ' xlSheet.
                    releaseObject1(xlSheet)

                    ' Same fixed tab color index as in the ledger branch.
                    ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                    ' Fits the column widths to the pasted data, before alignment and before the
                    ' header formatting.
                    ThisAddIn.Application.ActiveSheet.columns.autofit()
                    ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    ' Column A is later set to right alignment in the block at the end of this
                    ' branch, and that setting is what remains.
                    ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    ' With row 2 selected, FreezePanes keeps row 1 fixed at the top.
                    ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                    ' Freeze Panes at 2nd Row
                    ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                    ' Focus on A1
                    ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                    ' Header row alignment is applied after the UsedRange alignment, so it wins
                    ' for row 1.
                    ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

                    ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                    ' Widths are fitted again after the header formatting and before the cap
                    ' below.
                    ThisAddIn.Application.ActiveSheet.columns.autofit()

                    ' Goes through every used column once. The column count is read when the loop
                    ' starts.
                    For i = 0 To ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                        ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select

                        ' Columns wider than 80 are capped at 80 and set to wrap. For example, a
                        ' width of 95 becomes 80 with wrapping on, while a width of 40 is left
                        ' unchanged.
                        If ThisAddIn.Application.Selection.ColumnWidth > 80 Then

                            ThisAddIn.Application.Selection.ColumnWidth = 80
                            ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                        End If
                        ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
                    Next
                    ' Failures while aligning are ignored, and the branch goes on to
                    ' Optimise_Code6.
                    Try

                        ThisAddIn.Application.ActiveSheet.Range("A2").Select
                        ThisAddIn.Application.Selection.entirecolumn.select

                        ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        ' Columns D, E and F of the active sheet are right-aligned, as is column A
                        ' from the step just above.
                        ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                        ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                        ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                        ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        ' Ends with A1 selected.
                        ThisAddIn.Application.Cells(1, 1).Select
                    Catch ex As Exception

                    End Try

                End If
                ' Runs after either path of this branch, unless an exception earlier in the branch
                ' moved control to the catch below.
                Optimise_Code6()

            Catch ex As Exception
                ' Shows only the exception's message. A sheet already added stays in the workbook
                ' as far as it got.
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

        ElseIf Rb_Mon_Contains.Checked = True Then

            ' Third branch, reached when neither Rb_Ledger1 nor Rb_Group1 is checked and
            ' Rb_Mon_Contains is.
            ThisAddIn.Application.ScreenUpdating = False                             'XL Screen update OFF
            ThisAddIn.Application.DisplayAlerts = False

            Try
                ' The voucher-type gathering follows the same rule as the other two branches.
                If Rb_Ext_All1.Checked = True Then
                Else

                    If Rb_Ext_Select1.Checked = True Then
                        For i As Integer = 0 To Chk_Ext_VchType1.Items.Count - 1
                            If Chk_Ext_VchType1.GetItemChecked(i) Then
                                ' Entries are appended to SelectedVoucher2 in checklist order,
                                ' next to anything it already holds.
                                SelectedVoucher2.Add(Chk_Ext_VchType1.Items(i).ToString())
                            End If
                        Next

                        ' An empty list after appending stops the method here, before any request
                        ' is sent.
                        If SelectedVoucher2.Count = 0 Then
                            MessageBox.Show("Please Select any voucher type to perform.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Return
                        End If
                    End If
                End If
                responseFromTallyServer = Nothing
                RequestXML = Nothing

                ' The names are taken from the checked items of Chlb_Conledger1. Everything after
                ' this point matches the ledger branch, apart from which columns are right-aligned
                ' at the end.
                For Each item In Chlb_Conledger1.CheckedItems

                    Ledger = item.ToString
                    ' Tr_Led holds the name as listed, and Ledger is escaped for the request.
                    Tr_Led = Ledger

                    If Ledger.Contains("&") Then
                        Try
                            ' The & escape runs first, so that the & in each numeric reference
                            ' added below is left untouched.
                            Ledger = Ledger.Replace("&", "&amp;")
                        Catch ex As Exception

                        End Try
                    End If
                    If Ledger.Contains("'") Then
                        Try
                        Catch ex As Exception

                        End Try
                    End If
                    If Ledger.Contains("""") Then
                        Try
                            ' Quotes are removed so that the name stays intact inside the double
                            ' quotes around it in CHILDOF.
                            Ledger = Ledger.Replace("""", "")
                        Catch ex As Exception

                        End Try
                    End If
                    If Ledger.Contains("Â") Then
                        Try
                            ' The capital-letter references follow the same list and order as the
                            ' other branches.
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
                            ' The small-letter references start here. Their order matches the case
                            ' order in the chain after the request.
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

                        ' The same envelope as the other branches, with this name placed in
                        ' CHILDOF between the two year fields.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><SVFROMDATE TYPE=""Date"">" + StartingYear + "</SVFROMDATE><SVTODATE TYPE=""Date"">" + EndingYear + "</SVTODATE><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>" + """" + Ledger + """" + "</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                        responseFromTallyServer = Nothing
                        ' A throw from this call goes to the connection-error catch, which ends
                        ' the method.
                        responseFromTallyServer = Response_TallyRequest()
                        Try
                            If Ledger.Contains("&#194;") Then
                                Try
                                    ' Every ? in the response becomes Â, wherever it appears.
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Â")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Â")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#264;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Ĉ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Ĉ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#202;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Ê")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Ê")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#284;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Ĝ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Ĝ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#292;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Ĥ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Ĥ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#206;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Î")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Î")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#308;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Ĵ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Ĵ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#212;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Ô")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Ô")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#348;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Ŝ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Ŝ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#219;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Û")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Û")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#372;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Ŵ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Ŵ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#374;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Ŷ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Ŷ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#7824;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "Ẑ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "Ẑ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#226;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "â")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "â")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#265;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "ĉ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "ĉ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#234;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "ê")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "ê")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#285;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "ĝ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "ĝ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#293;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "ĥ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "ĥ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#238;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "î")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "î")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#309;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "ĵ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "ĵ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#244;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "ô")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "ô")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#349;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "ŝ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "ŝ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#251;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "û")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "û")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#373;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "ŵ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "ŵ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#375;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "ŷ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "ŷ")
                                Catch ex As Exception

                                End Try
                            ElseIf Ledger.Contains("&#7825;") Then
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("?", "ẑ")
                                Catch ex As Exception

                                End Try
                                Try
                                    responseFromTallyServer = responseFromTallyServer.Replace("�", "ẑ")
                                Catch ex As Exception

                                End Try
                            Else
                                responseFromTallyServer = responseFromTallyServer.Replace("?", "")
                            End If
                        Catch ex As Exception

                        End Try

                        Try
                            ' HttpReplace errors are swallowed, as in the other branches.
                            HttpReplace()
                        Catch ex As Exception

                        End Try

                    Catch ex As Exception                                       ' Error handling for any other unrecognised error
                        ' Reached when building or sending this name's request throws. The
                        ' progress bar is ended before the message is shown.
                        EndProgressBar()
                        MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' Leaves the method, so no later name is requested and no sheet is made.
                        Return

                    End Try
                    Try
                        ' Called for each name whose request succeeded, after the call inside the
                        ' Try above.
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                    EndProgressBar()
                    ' Handles this name's patched response before the next pass overwrites the
                    ' shared fields.
                    Optimise_Code4()

                Next

                ' Runs once, after the last checked name and before the row count is tested.
                Optimise_Code5()
                GFName = "DayBook_Extract"
                ' Zero rows leads to the no-record list. Any rows lead to a new sheet.
                If DGV_DisplayMonthWise.RowCount = 0 Then
                    ShtReadyToAddStatus = "No"
                    Tr_Bal = "Yes"
                    EndProgressBar()
                    Try
                        ' Three columns on the no-record grid, with names written only to column
                        ' 0.
                        Dgv_NoRecordLedger1.ColumnCount = 3
                    Catch ex As Exception

                    End Try
                    Try

                        ' Adds one row per NoRecordLedger entry to the rows Dgv_NoRecordLedger1
                        ' already has.
                        For i As Integer = 0 To NoRecordLedger.Count - 1
                            Dgv_NoRecordLedger1.Rows.Add()
                            Dgv_NoRecordLedger1.Rows(Dgv_NoRecordLedger1.RowCount - 1).Cells(0).Value = NoRecordLedger(i)
                        Next
                    Catch ex As Exception

                    End Try

                Else

                    ShtReadyToAddStatus = "Yes"
                    Tr_Bal = "No"
                    ' Adds the sheet after the active one, and the new sheet becomes active for
                    ' every step below.
                    Dim xlShtEmpDet = ThisAddIn.Application.ActiveWorkbook.Worksheets.Add((System.Reflection.Missing.Value), Globals.ThisAddIn.Application.ActiveWorkbook.Sheets((ThisAddIn.Application.ActiveSheet.name)), (System.Reflection.Missing.Value), (System.Reflection.Missing.Value))
                    Dim Sratus = GFName

                    ' A rejected name is retried with "_" and the current millisecond appended. A
                    ' second failure ends the branch with a message.
                    Try

                        SheetFileName = Monthly_ShtName

                        ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                    Catch ex As Exception
                        SheetFileName = Monthly_ShtName & "_" & Now.Millisecond

                        ThisAddIn.Application.ActiveSheet.Name = SheetFileName

                    End Try
                    Try
                        ' Errors from Delimiters are ignored, and the headers are written
                        ' regardless.
                        Delimiters()
                    Catch ex As Exception

                    End Try
                    For x As Integer = 0 To DGV_DisplayMonthWise.Columns.Count - 1
                        ' Writes the grid's header texts into row 1, starting at A1.
                        ThisAddIn.Application.ActiveSheet.cells(1, x + 1) = DGV_DisplayMonthWise.Columns(x).HeaderText.ToString
                    Next

                    Dim xlSheet = ThisAddIn.Application.ActiveSheet
                    Dim oMissing As Object = System.Reflection.Missing.Value
                    Dim oSheet As Object
                    oSheet = xlSheet
                    oSheet.Range("A1", oMissing).EntireRow.Font.Bold = True 'Font Bold
                    DGV_DisplayMonthWise.ClipboardCopyMode =
    DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                    DGV_DisplayMonthWise.SelectAll()

                    ' Copies the selected cells without headers, as tab-separated text.
                    Dim clipboardData As String = TryCast(DGV_DisplayMonthWise.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

                    ' Puts the text on the clipboard so that Excel's Paste can read it. This
                    ' replaces whatever the user had copied.
                    Clipboard.SetText(clipboardData, TextDataFormat.UnicodeText)

                    ' The selection starts at A2 and covers ColumnCount columns and RowCount rows,
                    ' so the pasted block sits directly under the headers.
                    oSheet.Range("A2:" & ConvertToLetter(DGV_DisplayMonthWise.ColumnCount) & DGV_DisplayMonthWise.RowCount + 1, oMissing).Select()
                    oSheet.Paste()

                    Clipboard.Clear()

                    oSheet = Nothing
                    ' The rest of this branch reaches the sheet through ActiveSheet.
                    releaseObject1(xlSheet)

                    ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                    ' First fit of the column widths, sized to the pasted data.
                    ThisAddIn.Application.ActiveSheet.columns.autofit()
                    ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                    ' Freeze Panes at 2nd Row
                    ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                    ' Focus on A1
                    ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                    ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

                    ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                    ThisAddIn.Application.ActiveSheet.columns.autofit()

                    ' Each used column is checked once, and any wider than 80 is capped at 80 and
                    ' set to wrap.
                    For i = 0 To ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                        ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select

                        If ThisAddIn.Application.Selection.ColumnWidth > 80 Then

                            ThisAddIn.Application.Selection.ColumnWidth = 80
                            ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                        End If
                        ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
                    Next
                    ' Alignment errors are ignored, so Optimise_Code6 still runs.
                    Try

                        ThisAddIn.Application.ActiveSheet.Range("A2").Select
                        ThisAddIn.Application.Selection.entirecolumn.select

                        ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        ' Only columns D and E are right-aligned in this branch, together with
                        ' column A from above. Column F keeps the left alignment set earlier,
                        ' which differs from the other two branches.
                        ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                        ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                        ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        ' Leaves A1 selected.
                        ThisAddIn.Application.Cells(1, 1).Select
                    Catch ex As Exception

                    End Try

                End If
                ' Runs on both paths of this branch, unless an earlier exception moved control to
                ' the catch.
                Optimise_Code6()

            Catch ex As Exception
                ' Shows only the exception's message. A sheet already added stays in the workbook
                ' as far as it got.
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

        End If
        ' Runs after whichever branch was taken, including after a caught exception. The
        ' Returns for an empty voucher-type selection and for a connection error leave the method
        ' before reaching it. The connection-error path ends the progress bar itself first.
        EndProgressBar()
    End Sub
End Class
