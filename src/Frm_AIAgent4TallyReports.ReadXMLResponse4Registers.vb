' Loads a Tally voucher register into the form's grid, and also handles the AI agent's response
' preview and a per-day usage cap. ReadXMLResponse4Registers picks a sheet name from the voucher
' type ID in AIXMLRequest and copies that request into RequestXML. It then fetches the reply
' through Response_TallyRequest and strips encoded line breaks and control characters. It parses
' the XML and writes one grid row per ledger or accounting allocation of each voucher, then
' reduces the debit and credit columns to plain numbers. Host alerts and screen updating stay off
' while it runs, and its error handlers and its end turn them back on. Btn_PreviewResponse_Click
' pulls a fenced XML or SQL block from the AI reply into shared fields before opening the preview
' form, and PerformLimitedFunction counts uses per day in application settings and reports the
' outcome through DailyVerfication.
Imports System.IO
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Win32.TaskScheduler
Imports Newtonsoft.Json

Partial Public Class Frm_AIAgent4TallyReports
    Inherits System.Windows.Forms.Form

    '### Trial Use Limitation to Encourage Sales _ Agent Specific

    Private Sub ReadXMLResponse4Registers()

        ' Alerts and screen redraw of the host application are suppressed while the grid fills;
        ' the error handlers and the end of the method turn both back on.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        STartProgressBar()

        ' The sheet name is chosen from the voucher type ID embedded in the request. The checks
        ' run in order and the first match wins, and a request matching none of them leaves
        ' SheetName2Display at whatever it held before.
        If AIXMLRequest.Contains("<ID>Sales Vouchers</ID>") Then
            SheetName2Display = "SalesRegister"
        ElseIf AIXMLRequest.Contains("<ID>Purchase Vouchers</ID>") Then
            SheetName2Display = "PurchaseRegister"
        ElseIf AIXMLRequest.Contains("<ID>Contra Vouchers</ID>") Then
            SheetName2Display = "ContraRegister"
        ElseIf AIXMLRequest.Contains("<ID>Credit Note Vouchers</ID>") Then
            SheetName2Display = "CrNoteRegister"
        ElseIf AIXMLRequest.Contains("<ID>Debit Note Vouchers</ID>") Then
            SheetName2Display = "DrNoteRegister"
        ElseIf AIXMLRequest.Contains("<ID>Journal Vouchers</ID>") Then
            SheetName2Display = "JournalRegister"
        ElseIf AIXMLRequest.Contains("<ID>Payment Vouchers</ID>") Then
            SheetName2Display = "PaymentRegister"
        ElseIf AIXMLRequest.Contains("<ID>Receipt Vouchers</ID>") Then
            SheetName2Display = "ReceiptRegister"

        End If

        Dim tallyResponse As String = Nothing
        ' RequestXML is assigned before Response_TallyRequest runs, so the shared field holds this
        ' request when the call is made.
        RequestXML = AIXMLRequest

        Try
            tallyResponse = Nothing
            tallyResponse = Response_TallyRequest()

            'Fix Special Returnes and Characters returned
            Try
                ' Every '?' is deleted from the raw reply. If the reply is Nothing, Replace throws
                ' and the empty Catch leaves tallyResponse as Nothing, which the Nothing check
                ' further down then handles.
                tallyResponse = tallyResponse.Replace("?", "")
            Catch ex As Exception

            End Try

            'Fix Special Returnes and Characters returned
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' A failure while fetching from Tally lands here. The progress bar is closed and the
            ' host settings are restored before the message, so the user is not left with alerts
            ' and redraw disabled.
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Exit Sub
        End Try

        'Fix Special Returnes and Characters returned
        Try
            HttpReplace()
        Catch ex As Exception

        End Try

        ' In Visual Basic a String compared with = Nothing is also true for an empty string, so
        ' both a missing and an empty reply just close the progress bar and leave the grid
        ' untouched.
        If tallyResponse = Nothing Then
            EndProgressBar()
        Else

            Try
                Dim input As String = tallyResponse
                ' Encoded CR/LF and &quot; entities are removed before parsing.
                ' "Line1&#13;&#10;Line2" becomes "Line1Line2", and quotes vanish from narrations.
                Dim regex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result As String = regex.Replace(input, "")
                tallyResponse = result
                '#2070 removed &#x4; &#x1; &#x3; 
            Catch ex As Exception

            End Try

            Try
                ' Chr(5) control characters are turned into spaces rather than deleted, so text on
                ' either side stays separated; XML 1.0 does not allow this character, so leaving
                ' it in would make the load fail.
                tallyResponse = tallyResponse.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try


            Try

                ' Load the XML document
                Dim xmlDoc As New XmlDocument()
                ' Clearing XmlResolver stops the parser from fetching external DTDs or entities
                ' referenced by the reply.
                xmlDoc.XmlResolver = Nothing
                Try
                    ' The cleaned reply is parsed in memory first. Only if that throws is it
                    ' handed to GetNewXMLFile and the document read instead from test_Db.XML under
                    ' pfFolderPath, which is deleted after the grid has been filled.
                    xmlDoc.Load(New StringReader(tallyResponse))
                Catch ex As Exception

                    'Attempt to convert the invalid characters
                    GetNewXMLFile(tallyResponse)

                    ' If this second load also fails, the exception reaches the outer Catch, which
                    ' shows a warning and leaves the method.
                    xmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")

                End Try

                ' Select the specified nodes
                Dim nodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/VOUCHER")

                ' Iterate through the selected nodes and extract the data
                For Each node As XmlNode In nodes
                    ' Each field starts as Nothing and is filled by its own Try. SelectSingleNode
                    ' returns Nothing for a missing child, which makes InnerText throw, so a
                    ' voucher lacking DATE, VOUCHERTYPENAME, VOUCHERNUMBER or NARRATION still
                    ' produces a row with that cell left empty.
                    Dim dateValue As String = Nothing
                    Dim voucherType As String = Nothing
                    Dim voucherNo As String = Nothing
                    Dim narration As String = Nothing
                    Dim formatedDate As String = Nothing


                    ' Extract the required data based on your XML structure
                    Try
                        dateValue = node.SelectSingleNode("DATE").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        voucherType = node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        voucherNo = node.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        narration = node.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        If dateValue IsNot Nothing AndAlso dateValue <> "" Then
                            ' DATE is read as YYYYMMDD: characters 0-3 are the year, 4-5 the month
                            ' and 6-7 the day. The CDate result is replaced at once by a 'day
                            ' monthname year' string built with getMonthName, and the Catch builds
                            ' the same string when CDate rejects the value. A DATE shorter than
                            ' eight characters makes Substring throw inside the Catch as well,
                            ' which ends the whole load through the outer warning handler.
                            formatedDate = CDate(dateValue.Substring(6, 2) & "/" & dateValue.Substring(4, 2) & "/" & dateValue.Substring(0, 4))
                            formatedDate = dateValue.Substring(6, 2) & " " & getMonthName(dateValue.Substring(4, 2)) & " " & dateValue.Substring(0, 4)
                        End If

                    Catch ex As Exception
                        formatedDate = dateValue.Substring(6, 2) & " " & getMonthName(dateValue.Substring(4, 2)) & " " & dateValue.Substring(0, 4)
                    End Try

                    'Adding New Row
                    DGV_Display.Rows.Add()

                    'Populate Values to Recently Added Rows
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = formatedDate
                    ' The grid's columns are used as 0 date, 1 ledger, 2 voucher type, 3 voucher
                    ' number, 4 debit, 5 credit and 6 narration. The voucher row gets everything
                    ' except the ledger and amounts, which the first entry found below supplies.
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = voucherType
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = voucherNo
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = narration

                    ' count is shared by the three entry loops that follow. While it is zero an
                    ' entry fills the voucher's own row, and each later entry, in any of the
                    ' loops, adds a fresh row that repeats date, type and number but not
                    ' narration. A voucher with two ledger entries and one inventory allocation
                    ' therefore yields three rows.
                    Dim count As Integer = 0


                    'Extract Ledgers under the Voucher - Base Structure
                    Try
                        ' Select all child nodes
                        Dim LedgerEntries As XmlNodeList = node.SelectNodes("ALLLEDGERENTRIES.LIST")

                        ' Iterate through the selected nodes and extract the data
                        For Each LedgerEntry As XmlNode In LedgerEntries
                            If count = 0 Then
                                Dim ledgerName As String = ""
                                Dim ledgerValue As String = ""
                                ' Name and amount are read in one Try, so a missing LEDGERNAME
                                ' leaves both empty, while a missing AMOUNT leaves only the amount
                                ' empty.
                                Try
                                    ledgerName = LedgerEntry.SelectSingleNode("LEDGERNAME").InnerText
                                    ledgerValue = LedgerEntry.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                'Adding Ledger Name 
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledgerName

                                ' A minus sign marks a debit, written to column 4 with the sign
                                ' dropped, and anything else goes to the credit column 5, so
                                ' '-1500.00' appears as 1500.00 under debit. An empty amount takes
                                ' the credit branch and leaves column 5 empty.
                                If ledgerValue.Contains("-") Then

                                    ' When the amount holds '=', only the text after the first '='
                                    ' is kept and the currency prefix is removed. A value ending
                                    ' in '= -₹ 500' yields ' 500' in the debit column, and the
                                    ' cleaning pass later strips the leading space.
                                    If ledgerValue.Contains("=") Then
                                        Dim nums() As String = ledgerValue.Split("=")

                                        'Adding Value to Debit Column

                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = nums(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = ledgerValue.Replace("-", "")

                                    End If


                                Else

                                    ' For credits the prefix removed is ' ₹ ' with a leading
                                    ' space, matching text after '=' such as ' ₹ 500', which
                                    ' becomes '500'.
                                    If ledgerValue.Contains("=") Then
                                        Dim nums() As String = ledgerValue.Split("=")
                                        'Adding Value to Credit Column
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = nums(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ledgerValue
                                    End If


                                End If
                            Else

                                'Adding New Row
                                DGV_Display.Rows.Add()

                                'Populate Values to Recently Added Rows
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = formatedDate
                                ' A later entry starts its own row and copies the voucher's date,
                                ' type and number so each row can be read on its own.
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = voucherType
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = voucherNo

                                Dim ledgerName As String = ""
                                Dim ledgerValue As String = ""
                                Try
                                    ledgerName = LedgerEntry.SelectSingleNode("LEDGERNAME").InnerText
                                    ledgerValue = LedgerEntry.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                'Adding Ledger Name 
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledgerName

                                If ledgerValue.Contains("-") Then

                                    If ledgerValue.Contains("=") Then
                                        Dim nums() As String = ledgerValue.Split("=")

                                        'Adding Value to Debit Column

                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = nums(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = ledgerValue.Replace("-", "")

                                    End If


                                Else

                                    If ledgerValue.Contains("=") Then
                                        Dim nums() As String = ledgerValue.Split("=")
                                        'Adding Value to Credit Column
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = nums(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ledgerValue
                                    End If

                                End If

                            End If


                            ' count rises for every entry handled, including ones whose name or
                            ' amount could not be read, so only the very first entry of a voucher
                            ' shares the voucher's row.
                            count += 1
                        Next

                    Catch ex As Exception

                    End Try


                    'Extract Ledgers under the Voucher - Alternate Structure
                    Try
                        ' Select all child nodes
                        Dim LedgerEntries As XmlNodeList = node.SelectNodes("LEDGERENTRIES.LIST")

                        ' Iterate through the selected nodes and extract the data
                        For Each LedgerEntry As XmlNode In LedgerEntries
                            ' LEDGERENTRIES.LIST entries follow the same placement and sign rules.
                            ' Because count carries over, one of them fills the voucher row only
                            ' when no ALLLEDGERENTRIES.LIST entry was found.
                            If count = 0 Then
                                Dim ledgerName As String = ""
                                Dim ledgerValue As String = ""
                                Try
                                    ledgerName = LedgerEntry.SelectSingleNode("LEDGERNAME").InnerText
                                    ledgerValue = LedgerEntry.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                'Adding Ledger Name 
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledgerName

                                If ledgerValue.Contains("-") Then

                                    If ledgerValue.Contains("=") Then
                                        Dim nums() As String = ledgerValue.Split("=")

                                        'Adding Value to Debit Column

                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = nums(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = ledgerValue.Replace("-", "")

                                    End If


                                Else
                                    If ledgerValue.Contains("=") Then
                                        Dim nums() As String = ledgerValue.Split("=")
                                        'Adding Value to Credit Column
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = nums(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ledgerValue.Replace("-", "")
                                    End If

                                End If
                            Else

                                'Adding New Row
                                DGV_Display.Rows.Add()

                                'Populate Values to Recently Added Rows
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = formatedDate
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = voucherType
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = voucherNo

                                Dim ledgerName As String = ""
                                Dim ledgerValue As String = ""
                                Try
                                    ledgerName = LedgerEntry.SelectSingleNode("LEDGERNAME").InnerText
                                    ledgerValue = LedgerEntry.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                'Adding Ledger Name 
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledgerName

                                If ledgerValue.Contains("-") Then

                                    If ledgerValue.Contains("=") Then
                                        Dim nums() As String = ledgerValue.Split("=")

                                        'Adding Value to Debit Column

                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = nums(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = ledgerValue.Replace("-", "")

                                    End If


                                Else
                                    If ledgerValue.Contains("=") Then
                                        Dim nums() As String = ledgerValue.Split("=")
                                        'Adding Value to Credit Column
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = nums(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ledgerValue.Replace("-", "")
                                    End If


                                End If

                            End If


                            count += 1
                        Next

                    Catch ex As Exception

                    End Try

                    'Extract Ledgers under the Voucher - ALLINVENTORYENTRIES.LIST
                    Try
                        ' Select all child nodes
                        Dim InventoryEntries As XmlNodeList = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                        ' Iterate through the selected nodes and extract the data
                        For Each InventoryEntry As XmlNode In InventoryEntries
                            ' Accounting allocations nested under each inventory entry are treated
                            ' like ledger lines, so the ledger allocated to each stock line
                            ' appears as its own row with the allocation's amount.
                            If count = 0 Then
                                Dim LedgerName As String = ""
                                Dim LedgerValue As String = ""
                                Try
                                    LedgerName = InventoryEntry.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerValue = InventoryEntry.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                'Adding Ledger Name 
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = LedgerName

                                If LedgerValue.Contains("-") Then

                                    If LedgerValue.Contains("=") Then
                                        Dim nums() As String = LedgerValue.Split("=")

                                        'Adding Value to Debit Column

                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = nums(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = LedgerValue.Replace("-", "")

                                    End If


                                Else
                                    If LedgerValue.Contains("=") Then
                                        Dim nums() As String = LedgerValue.Split("=")
                                        'Adding Value to Credit Column

                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = nums(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = LedgerValue.Replace("-", "")
                                    End If


                                End If
                            Else

                                'Adding New Row
                                DGV_Display.Rows.Add()

                                'Populate Values to Recently Added Rows
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = formatedDate
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = voucherType
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = voucherNo

                                Dim LedgerName As String = ""
                                Dim LedgerValue As String = ""
                                Try
                                    LedgerName = InventoryEntry.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerValue = InventoryEntry.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                'Adding Ledger Name 
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = LedgerName

                                If LedgerValue.Contains("-") Then

                                    If LedgerValue.Contains("=") Then
                                        Dim nums() As String = LedgerValue.Split("=")

                                        'Adding Value to Debit Column

                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = nums(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = LedgerValue.Replace("-", "")

                                    End If


                                Else
                                    If LedgerValue.Contains("=") Then
                                        Dim nums() As String = LedgerValue.Split("=")
                                        'Adding Value to Credit Column
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = nums(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = LedgerValue.Replace("-", "")
                                    End If


                                End If

                            End If


                            count += 1
                        Next


                    Catch ex As Exception

                    End Try


                Next

            Catch ex As Exception

                ' Any error that escapes the per-field handlers, such as a failed fallback load or
                ' a malformed DATE, stops the load here, and rows already added stay in the grid.
                EndProgressBar()
                '###
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True

                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Exit Sub
            End Try

            Try

                'Clean Amount Column of Commaa

                For i As Integer = 0 To DGV_Display.Rows.Count - 1
                    ' Debit and credit cells are reduced to digits and '.', so thousands
                    ' separators, spaces and currency signs vanish: '1,23,456.00' becomes
                    ' '123456.00'. Each unwanted character is removed everywhere in the working
                    ' copy at once, while For Each keeps walking the original characters, so the
                    ' result holds only digits and points.
                    If DGV_Display.Rows(i).Cells(4).Value IsNot Nothing Then
                        DGV_Display.Rows(i).Cells(4).Value = DGV_Display.Rows(i).Cells(4).Value.ToString().Replace("-", "")
                        Dim inputString As String = DGV_Display.Rows(i).Cells(4).Value
                        ' inputString <> Nothing is false for an empty string too, so empty cells
                        ' skip the filter and are written back unchanged.
                        If inputString <> Nothing Then
                            For Each c As Char In inputString
                                Select Case c
                                    Case "."c, "0"c To "9"c
                                        ' Keep digits and decimal point characters
                                    Case Else
                                        ' Remove any other characters
                                        inputString = inputString.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display.Rows(i).Cells(4).Value = inputString

                    End If
                    If DGV_Display.Rows(i).Cells(5).Value IsNot Nothing Then
                        Dim inputString As String = DGV_Display.Rows(i).Cells(5).Value
                        If inputString <> Nothing Then
                            For Each c As Char In inputString
                                Select Case c
                                    Case "."c, "0"c To "9"c
                                        ' Keep digits and decimal point characters
                                    Case Else
                                        ' Remove any other characters
                                        inputString = inputString.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display.Rows(i).Cells(5).Value = inputString
                    End If

                Next
            Catch ex As Exception

            End Try

            ' Right alignment lines up the cleaned figures in both amount columns.
            DGV_Display.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Display.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            EndProgressBar()

            Try
                ' The fallback file is removed whether or not it was used, and a failed delete is
                ' ignored.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try


        End If

        ' This is also reached when the reply was empty, so alerts and redraw are restored on that
        ' path as well.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Each tick flips the label's visibility, so the response text blinks for as long as
        ' Timer1 runs.
        Lbl_ResponseText.Visible = Not Lbl_ResponseText.Visible
    End Sub

    Private Sub Btn_PreviewResponse_Click(sender As Object, e As EventArgs) Handles Btn_PreviewResponse.Click

        ' AIXMLStatus is set before any parsing, so it holds 'PreviewResponse' even when no fenced
        ' block is found.
        AIXMLStatus = "PreviewResponse"

        ' Logic #2179; AI Response need not be SQL Query. This will trouble Preview and Execute Button which consumes SQL Text only from Preview Button 
        'This is a Critical Code

        Try
            ' Define a regular expression for extracting XML
            Dim xmlPattern As String = "```xml\s*(.*?)\s*```"

            ' Match the XML section in the response
            Dim xmlMatch As Match = Regex.Match(Txt_ResponseText.Text, xmlPattern, RegexOptions.Singleline)

            ' Check if the XML section is found
            If xmlMatch.Success Then
                ' Get the XML part of the response
                FinalSQLQuery = xmlMatch.Groups(1).Value

                'Making it visable in case of XML Specific
                Txt_ResponseText.Text = FinalSQLQuery
                ' The lazy pattern with Singleline spans lines and takes only the first ```xml
                ' block, with surrounding whitespace trimmed by the \s* parts. An XML block skips
                ' the SQL cleanup entirely: whitespace and semicolons are left as they are and
                ' AISQLQuery keeps its previous value.
                GoTo xml

            End If
        Catch ex As Exception

        End Try

        ' Define a regular expression for extracting the SQL query
        Dim sqlPattern As String = "```sql\s*(.*?)\s*```"

        ' Match the SQL query in the response
        Dim sqlMatch As Match = Regex.Match(ResponseText, sqlPattern, RegexOptions.Singleline)

        ' Check if the SQL query is found
        If sqlMatch.Success Then
            ' Get the SQL query from the match
            FinalSQLQuery = sqlMatch.Groups(1).Value
        End If

        ' Trim end-to-end and collapse whitespace inside text to single spaces
        Dim SQLQueryResponse As String = Regex.Replace(FinalSQLQuery, "\s+", " ").Trim()

        'Remove all semicolons
        SQLQueryResponse = SQLQueryResponse.Replace(";", "")

        'Replace in View
        Txt_ResponseText.Text = SQLQueryResponse


        ' AISQLQuery gets the cleaned text: whitespace runs become single spaces and every ';' is
        ' removed, so a block 'SELECT *\n  FROM Ledgers;' is stored as 'SELECT * FROM Ledgers'.
        ' The SQL match is read from ResponseText rather than the text box, and when no ```sql
        ' block is present FinalSQLQuery keeps whatever it held before.
        AISQLQuery = Txt_ResponseText.Text
xml:
        ' Both branches meet here, and AI_PreviewResponse carries the displayed text to
        ' Frm_PreviewResult.
        AI_PreviewResponse = Txt_ResponseText.Text

        Dim res As New Frm_PreviewResult
        ' ShowDialog opens the preview modally, so this handler does not return until that form
        ' closes.
        res.ShowDialog()

    End Sub

    Private Sub PerformLimitedFunction()
        ' *** 1. Get Last Run Date ###
        Dim lastRunStr As String = Nothing
        Dim regKeyPrisarex As Microsoft.Win32.RegistryKey
        Dim regKey As Microsoft.Win32.RegistryKey
        ' The subkey under HKEY_CURRENT_USER\Software named by Reg_Key is opened writable, and
        ' regKey is only a second reference to it.
        regKeyPrisarex = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software" & "\" & Reg_Key, True)
        regKey = regKeyPrisarex
        Dim lastRun As Object = regKey.GetValue("LKVID", "")
        lastRunStr = lastRun.ToString
        ' The stored value is passed through DecryprJustMeBoth_Global with gWinPwd, and the result
        ' is then parsed as a date.
        lastRunStr = DecryprJustMeBoth_Global(gWinPwd, lastRunStr)
        Dim lastRunDate As Date
        ' If the decrypted text is not a date, TryParse leaves lastRunDate at Date's default
        ' value, so the reset step below is skipped and the stored count carries on.
        DateTime.TryParse(lastRunStr, lastRunDate)

        ' *** 2. Compare Dates ###
        Dim today As Date = DateTime.Today

        ' *** 3. Reset the login count to zero for current day ###
        If lastRunDate.Date = Now.Date Then
            ' The daily count resets only when the registry date is today and the settings still
            ' hold another day, so a registry date from an earlier day leaves DailyCount as it
            ' was.
            If My.Settings.LastRunDate.Date <> today Then
                My.Settings.DailyCount = 0
                My.Settings.LastRunDate = today
                My.Settings.Save()
            End If

        End If

        ' *** 4. Check if the feature/action has exceeded daily usage
        If My.Settings.DailyCount < MaxDailyCount Then

            ' A use within the limit is counted and saved at once, so closing the program does not
            ' undo it. With a MaxDailyCount of 3 and a fresh count, the first three calls set
            ' DailyVerfication to 'True' and the fourth shows the message and sets 'False'.
            My.Settings.DailyCount += 1
            My.Settings.Save()

            DailyVerfication = "True"
        Else
            MessageBox.Show("You have reached the daily usage limit for this action. This feature will be available again tomorrow.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

            ' The outcome is left in DailyVerfication as the text 'True' or 'False' rather than
            ' returned.
            DailyVerfication = "False"
            Exit Sub
        End If

    End Sub


End Class
