' Builds a purchase register from the XML that Response_TallyRequest returns, and writes it into a
' new worksheet of the active workbook. The voucher XML is cleaned of encoded line breaks and
' quote entities, then parsed. When it cannot be parsed directly, it goes through GetNewXMLFile
' and a temporary file that is deleted near the end. Each voucher becomes one row of
' DGV_Display_Vch per ledger or allocation entry. The grid is then copied to the sheet through the
' clipboard and formatted, and rows or columns are dropped according to GFName, Rb_Details_Vch,
' Chk_Narration_Vch and Chk_PartyLedgerName_Vch. Shared state read or written here includes
' RequestXML, gReSecFld, GFName, pfFolderPath and the grid, which must be filled before the paste
' step.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Xml
Imports System.IO
Imports System.Text.RegularExpressions
Partial Public Class Frm_PurcReg_Basic
    Inherits System.Windows.Forms.Form
    ''' <summary>The running add-in, which this class's code reads as ThisAddIn.Application.</summary>
    Private Shared ReadOnly Property ThisAddIn As ThisAddIn
        Get
            ' Globals.ThisAddIn is read on every access, with nothing cached, so each
            ' ThisAddIn.Application call below goes back through the add-in global.
            Return Globals.ThisAddIn
        End Get
    End Property

    ''' <summary>
    ''' The method runs in a fixed order: fetch the response, clean it, parse the vouchers into grid
    ''' rows, normalise the amount cells, then add, fill and format the worksheet. Each early exit
    ''' stops the progress bar first, so the form is never left with a running bar.
    ''' </summary>
    Public Sub PurchaseRegister()
        Dim vchUrlResponse As String
        Dim ObjWorkSheet As Object

        Try

            ' Every exit path below, normal or error, calls EndProgressBar at least once after
            ' this start.
            STartProgressBar()

            vchUrlResponse = Nothing
            RequestXML = Nothing
            Try
                Try
                    ' RequestXML is cleared and then taken from gReSecFld before
                    ' Response_TallyRequest runs; a failure in this assignment is swallowed, so
                    ' the call below still happens.
                    RequestXML = gReSecFld
                Catch ex As Exception

                End Try

                vchUrlResponse = Nothing
                ' Only an exception thrown by this call reaches the connection-error handler
                ' below, because the neighbouring steps each swallow their own errors.
                vchUrlResponse = Response_TallyRequest()
                Try
                    ' Every question mark in the response is dropped; when the response is
                    ' Nothing, the resulting exception is swallowed and the Nothing check further
                    ' down ends the run.
                    vchUrlResponse = vchUrlResponse.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' The connection failure is reported and the method returns before any grid row or
                ' worksheet is created.
                EndProgressBar()
                ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' In VB a String compares equal to Nothing when it is Nothing or empty, so both cases
            ' end the run quietly, with no message and no sheet.
            If vchUrlResponse = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            ' To remove Special Characters ------------------------------------------------------ 
            Try
                Dim input As String = vchUrlResponse
                ' The alternatives are tried left to right, so an encoded CR LF pair is removed as
                ' one match before the single CR or LF forms; for example "A&#13;&#10;B" becomes
                ' "AB", and the encoded quote entity is removed wherever it appears.
                Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"

                Dim regex As New Regex(pattern, RegexOptions.Compiled)
                Dim result As String = regex.Replace(input, "")
                vchUrlResponse = result
            Catch ex As Exception

            End Try

            Try

                Dim xDoc As XmlDocument = New XmlDocument()

                Try
                    ' The first attempt parses the cleaned text directly; only a parse failure
                    ' takes the file route.
                    xDoc.Load(New IO.StringReader(vchUrlResponse))
                Catch ex As Exception
                    ' The fallback hands the response to GetNewXMLFile and then loads test_Db.XML
                    ' under pfFolderPath; if that load also throws, the outer handler shows the
                    ' message and ends the run.
                    GetNewXMLFile(vchUrlResponse)
                    xDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                ' The absolute path only matches VOUCHER elements under
                ' ENVELOPE/BODY/DATA/TALLYMESSAGE; no match gives an empty loop, which later
                ' produces the no-records message if the grid is still empty.
                Dim vchXmlNodeList As XmlNodeList = xDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/VOUCHER")
                ' The field variables are declared inside the loop, so every voucher starts with
                ' Nothing values and nothing carries over from the previous voucher.
                For Each vchXmlNode As XmlNode In vchXmlNodeList
                    Dim dbDateG As String = Nothing
                    Dim dbVchTypeG As String = Nothing
                    Dim dbVchNumG As String = Nothing
                    Dim dbDate As String = Nothing
                    Dim dbPartyLedgerName As String = Nothing
                    Dim dbNarration As String = Nothing

                    Try
                        ' SelectSingleNode returns Nothing for a missing element, and the
                        ' InnerText access then throws; each field has its own Try so that one
                        ' missing element leaves only that field as Nothing.
                        dbDateG = vchXmlNode.SelectSingleNode("DATE").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        dbVchTypeG = vchXmlNode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        dbVchNumG = vchXmlNode.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        dbPartyLedgerName = vchXmlNode.SelectSingleNode("PARTYLEDGERNAME").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        dbNarration = vchXmlNode.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        ' A Nothing or empty date skips this block.
                        If dbDateG IsNot Nothing AndAlso dbDateG.Length >= 8 Then
                            ' The date is read as four year characters, then two month characters,
                            ' then two day characters. The CDate result is discarded and the text
                            ' is rebuilt at 123. If CDate throws, the handler builds the same
                            ' text. A date shorter than eight characters never reaches this block;
                            ' it leaves the date cell empty.
                            dbDate = CDate(dbDateG.Substring(6, 2) & "/" & dbDateG.Substring(4, 2) & "/" & dbDateG.Substring(0, 4))
                            dbDate = dbDateG.Substring(6, 2) & " " & getMonthName(dbDateG.Substring(4, 2)) & " " & dbDateG.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        ' This handler runs outside the inner Try, so an exception raised here,
                        ' for example from getMonthName, goes to the outer handler and stops the
                        ' whole load.
                        dbDate = dbDateG.Substring(6, 2) & " " & getMonthName(dbDateG.Substring(4, 2)) & " " & dbDateG.Substring(0, 4)
                    End Try

                    ' Rows are appended to whatever DGV_Display_Vch already holds, since nothing
                    ' here clears it. RowCount - 1 always addresses the row just added. Cell 0 is
                    ' the date, 1 the ledger name, 2 the voucher type, 3 the number, 4
                    ' minus-signed amounts, 5 other amounts, 6 the party name and 7 the narration.
                    DGV_Display_Vch.Rows.Add()
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(0).Value = dbDate
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(2).Value = dbVchTypeG
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(3).Value = dbVchNumG
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(6).Value = dbPartyLedgerName
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(7).Value = dbNarration

                    ' Entries are gathered from three lists in turn: LEDGERENTRIES.LIST, then
                    ' ALLLEDGERENTRIES.LIST, then the ACCOUNTINGALLOCATIONS.LIST under each
                    ' ALLINVENTORYENTRIES.LIST.
                    Dim ledgerNodeList As XmlNodeList = vchXmlNode.SelectNodes("LEDGERENTRIES.LIST")

                    ' Vch counts entries across all three lists and is never reset between them,
                    ' so only the very first entry of a voucher fills the row added above. For
                    ' example, two ledger entries plus one allocation give three rows.
                    Dim Vch As Integer = 0
                    For Each ledgerNode As XmlNode In ledgerNodeList
                        ' The first entry writes into the voucher's existing row; any later entry
                        ' adds a new row that repeats the header fields.
                        If Vch = 0 Then
                            Dim dbName As String = ""
                            Dim dbAmount As String = ""

                            Try
                                ' Both reads share one Try, so a missing LEDGERNAME also skips the
                                ' AMOUNT read and leaves the amount as "", which takes the
                                ' no-minus, no-equals branch and puts "" in cell 5.
                                dbName = ledgerNode.SelectSingleNode("LEDGERNAME").InnerText
                                dbAmount = ledgerNode.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try

                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = dbName
                            ' The sign test looks for a minus anywhere in the text. For "-1500.00"
                            ' the minus is removed and "1500.00" goes to cell 4. For text
                            ' containing "=", only the piece after the first "=" is kept, with the
                            ' marked currency prefix removed, and any later pieces are dropped.
                            If dbAmount.Contains("-") Then
                                If dbAmount.Contains("=") Then
                                    ' Split with a one-character string splits on every "=", and
                                    ' index 1 always exists here because the text is known to
                                    ' contain one.
                                    Dim separatedString() As String = dbAmount.Split("=")

                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = separatedString(1).Replace("-₹ ", "")
                                Else
                                    ' Every minus sign is removed, not only a leading one.
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = dbAmount.Replace("-", "")
                                End If
                            Else
                                If dbAmount.Contains("=") Then
                                    Dim separatedString() As String = dbAmount.Split("=")

                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = separatedString(1).Replace(" ₹ ", "")
                                Else
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = dbAmount
                                End If
                            End If
                        Else
                            ' Later entries get their own row, which copies date, type, number and
                            ' party name but not the narration, so the narration appears only on
                            ' the voucher's first row.
                            DGV_Display_Vch.Rows.Add()


                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(0).Value = dbDate
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(2).Value = dbVchTypeG
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(3).Value = dbVchNumG
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(6).Value = dbPartyLedgerName


                            Dim dbName As String = ""
                            Dim dbAmount As String = ""

                            Try
                                dbName = ledgerNode.SelectSingleNode("LEDGERNAME").InnerText
                                dbAmount = ledgerNode.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try

                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = dbName
                            If dbAmount.Contains("-") Then
                                If dbAmount.Contains("=") Then
                                    Dim separatedString() As String = dbAmount.Split("=")

                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = separatedString(1).Replace("-₹ ", "")
                                Else
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = dbAmount.Replace("-", "")
                                End If
                            Else
                                If dbAmount.Contains("=") Then
                                    Dim separatedString() As String = dbAmount.Split("=")

                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = separatedString(1).Replace(" ₹ ", "")
                                Else
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = dbAmount
                                End If
                            End If

                        End If
                        ' Incremented for every entry, whichever branch ran, so the next list sees
                        ' a non-zero count as soon as any earlier entry exists.
                        Vch = Vch + 1
                    Next
                    Try
                        ' An exception inside this Try ends only this list's loop; the inventory
                        ' allocations below are still read for the same voucher.
                        Dim ledgerNodeLis As XmlNodeList = vchXmlNode.SelectNodes("ALLLEDGERENTRIES.LIST")
                        For Each ledgerNode As XmlNode In ledgerNodeLis
                            ' When the voucher had no LEDGERENTRIES.LIST entries, the first entry
                            ' here fills the voucher's own row, using the same sign and "=" split
                            ' as above.
                            If Vch = 0 Then
                                Dim dbName As String = ""
                                Dim dbAmount As String = ""

                                Try
                                    dbName = ledgerNode.SelectSingleNode("LEDGERNAME").InnerText
                                    dbAmount = ledgerNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = dbName
                                If dbAmount.Contains("-") Then
                                    If dbAmount.Contains("=") Then
                                        Dim separatedString() As String = dbAmount.Split("=")

                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = separatedString(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = dbAmount.Replace("-", "")
                                    End If
                                Else
                                    If dbAmount.Contains("=") Then
                                        Dim separatedString() As String = dbAmount.Split("=")

                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = separatedString(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = dbAmount
                                    End If
                                End If
                            Else
                                DGV_Display_Vch.Rows.Add()


                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(0).Value = dbDate
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(2).Value = dbVchTypeG
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(3).Value = dbVchNumG
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(6).Value = dbPartyLedgerName


                                Dim dbName As String = ""
                                Dim dbAmount As String = ""

                                Try
                                    dbName = ledgerNode.SelectSingleNode("LEDGERNAME").InnerText
                                    dbAmount = ledgerNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = dbName
                                If dbAmount.Contains("-") Then
                                    If dbAmount.Contains("=") Then
                                        Dim separatedString() As String = dbAmount.Split("=")

                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = separatedString(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = dbAmount.Replace("-", "")
                                    End If
                                Else
                                    If dbAmount.Contains("=") Then
                                        Dim separatedString() As String = dbAmount.Split("=")

                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = separatedString(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = dbAmount
                                    End If
                                End If

                            End If
                            Vch = Vch + 1
                        Next
                    Catch ex As Exception

                    End Try
                    ' This loop has no Try of its own, so an exception here goes to the outer
                    ' handler and ends the load for all remaining vouchers.
                    Dim StockItemName As XmlNodeList = vchXmlNode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                    For Each StockItemNameNode As XmlNode In StockItemName
                        ' The first allocation fills the voucher's own row only when neither
                        ' ledger list produced an entry; otherwise every allocation adds a row.
                        If Vch = 0 Then
                            Dim StknaName As String = ""
                            Dim StkAmout As String = ""

                            Try
                                StknaName = StockItemNameNode.SelectSingleNode("LEDGERNAME").InnerText
                                StkAmout = StockItemNameNode.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try

                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = StknaName
                            If StkAmout.Contains("-") Then
                                If StkAmout.Contains("=") Then
                                    Dim separatedString() As String = StkAmout.Split("=")

                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = separatedString(1).Replace("-₹ ", "")
                                Else
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = StkAmout.Replace("-", "")
                                End If
                            Else
                                If StkAmout.Contains("=") Then
                                    Dim separatedString() As String = StkAmout.Split("=")

                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = separatedString(1).Replace(" ₹ ", "")
                                Else
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = StkAmout
                                End If
                            End If

                        Else
                            DGV_Display_Vch.Rows.Add()


                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(0).Value = dbDate
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(2).Value = dbVchTypeG
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(3).Value = dbVchNumG
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(6).Value = dbPartyLedgerName


                            Dim StknaName As String = ""
                            Dim StkAmout As String = ""

                            Try
                                StknaName = StockItemNameNode.SelectSingleNode("LEDGERNAME").InnerText
                                StkAmout = StockItemNameNode.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try

                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = StknaName
                            If StkAmout.Contains("-") Then
                                If StkAmout.Contains("=") Then
                                    Dim separatedString() As String = StkAmout.Split("=")

                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = separatedString(1).Replace("-₹ ", "")
                                Else
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = StkAmout.Replace("-", "")
                                End If
                            Else
                                If StkAmout.Contains("=") Then
                                    Dim separatedString() As String = StkAmout.Split("=")

                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = separatedString(1).Replace(" ₹ ", "")
                                Else
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = StkAmout
                                End If
                            End If
                        End If
                        Vch = Vch + 1
                    Next

                Next

            Catch ex As Exception


                ' Any parse or grid error not caught locally ends the run here; rows already added
                ' stay in the grid and no worksheet is created.
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ThisAddIn.Application.ScreenUpdating = True
                Exit Sub

            End Try


            Try
                ' This second pass keeps only digits and "." in cells 4 and 5, so for example "
                ' 1,50,000.00" becomes "150000.00".
                For i As Integer = 0 To DGV_Display_Vch.Rows.Count - 1
                    If DGV_Display_Vch.Rows(i).Cells(4).Value IsNot Nothing Then
                        ' Cell 4 has every minus removed before the character filter, which would
                        ' also drop it.
                        DGV_Display_Vch.Rows(i).Cells(4).Value = DGV_Display_Vch.Rows(i).Cells(4).Value.ToString().Replace("-", "")
                        Dim exp As String = DGV_Display_Vch.Rows(i).Cells(4).Value

                        If exp <> Nothing Then
                            ' For Each walks the original text, while Replace removes every
                            ' occurrence of a character the first time it is met; later hits of
                            ' the same character then find nothing to remove.
                            For Each chr As Char In exp
                                Select Case chr
                                    Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c
                                    Case Else
                                        exp = exp.Replace(chr, String.Empty)
                                End Select
                            Next chr
                        End If
                        DGV_Display_Vch.Rows(i).Cells(4).Value = exp

                    End If
                    If DGV_Display_Vch.Rows(i).Cells(5).Value IsNot Nothing Then
                        Dim exp As String = DGV_Display_Vch.Rows(i).Cells(5).Value
                        ' An empty string counts as Nothing in this VB comparison, so "" skips the
                        ' filter and is written back unchanged.
                        If exp <> Nothing Then
                            For Each chr As Char In exp
                                Select Case chr
                                    Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c
                                    Case Else
                                        exp = exp.Replace(chr, String.Empty)
                                End Select
                            Next chr
                        End If
                        DGV_Display_Vch.Rows(i).Cells(5).Value = exp
                    End If
                Next

            Catch ex As Exception

            End Try
            ' Alignment is set on the grid only; the worksheet alignment is set separately after
            ' the paste.
            DGV_Display_Vch.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Display_Vch.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


            If GFName = "PurchaseRegister_Details" Then
                GFName = "PurchaseRegister_Details"
            End If
            If GFName = "PurchaseRegister_Summary" Then
                GFName = "PurchaseRegister_Summary"
            End If

            ' Reaching this point with zero rows means no voucher matched; the run ends before any
            ' worksheet is added.
            If DGV_Display_Vch.RowCount = 0 Then
                EndProgressBar()

                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            'DATAGRID END--------------------------------------------------------

            ObjWorkSheet = ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=ThisAddIn.Application.ActiveWorkbook.Sheets(ThisAddIn.Application.ActiveSheet.name))

            ' Worksheets.Add makes the new sheet active, so the rename below and all later
            ' ActiveSheet calls target that sheet. A name returned by ListOfSheetNames that Excel
            ' rejects is ignored, and the sheet keeps its default name.
            Dim sh As String
            sh = GFName
            Try
                Dim Sheetname As String
                Sheetname = ListOfSheetNames(sh)
                ThisAddIn.Application.ActiveSheet.Name = Sheetname
            Catch ex As Exception

            End Try
            Try
                ' Any error from Delimiters is ignored; it runs after the new sheet exists and
                ' before the headers are written.
                Delimiters()
            Catch ex As Exception

            End Try

            ' Row 1 gets every grid column's HeaderText, including Narration and Party Name, which
            ' may be deleted later by header text.
            For Col As Integer = 0 To DGV_Display_Vch.Columns.Count - 1
                ThisAddIn.Application.ActiveSheet.cells(1, Col + 1) = DGV_Display_Vch.Columns(Col).HeaderText.ToString
            Next

            Dim xlSheet As Object = ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Headers are left out of the copy because row 1 already holds them.
                DGV_Display_Vch.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                DGV_Display_Vch.SelectAll()
                ' GetClipboardContent returns the selected cells as tab-separated Unicode text,
                ' which the sheet Paste splits into columns.
                Dim dataObj As String = TryCast(DGV_Display_Vch.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(dataObj, TextDataFormat.UnicodeText)
                ' The target starts at A2 and ends at the column from ConvertToLetter(ColumnCount)
                ' and row RowCount + 1, because row 1 holds the headers; for example five grid
                ' rows end at row 6.
                .Range("A2:" & ConvertToLetter(DGV_Display_Vch.ColumnCount) & DGV_Display_Vch.RowCount + 1, misValue).Select()
                .Paste()
                ' The user's clipboard is replaced by the grid text for the paste and then
                ' cleared.
                Clipboard.Clear()
            End With
            ' Everything below reaches the sheet through ThisAddIn.Application.ActiveSheet, not
            ' through xlSheet.
            releaseObject1(xlSheet)
            ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            ThisAddIn.Application.ActiveSheet.columns.autofit()

            ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' With row 2 selected, FreezePanes freezes the rows above it, so the header row stays
            ' visible while scrolling.
            ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Only columns inside the used range are checked, and the widths come from the autofit
            ' just above.
            For x As Object = 0 To ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                ThisAddIn.Application.ActiveSheet.cells(1, x + 1).entirecolumn.select()
                ' Any column that autofit made wider than 80 is capped at 80 and wrapped, so long
                ' ledger names or narrations grow in height instead of width.
                If ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    ThisAddIn.Application.Selection.ColumnWidth = 80
                    ThisAddIn.Application.ActiveSheet.cells(1, x + 1).entirecolumn.WrapText = True
                End If
                ThisAddIn.Application.ActiveSheet.cells(1, x + 1).select()
            Next

            Try
                ' Grid cells 4 and 5 land in sheet columns E and F, so these two columns hold the
                ' amounts; each style is set in its own Try so one failure does not skip the
                ' other.
                ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Select()
                ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Try
                ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Select()
                ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            ThisAddIn.Application.ActiveSheet.cells(1, 1).select()


            Try
                ' These settings override the earlier left alignment, so columns A, D, E and F end
                ' up right-aligned. Selecting A2 and widening the selection to its column reaches
                ' column A.
                ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ThisAddIn.Application.Selection.entirecolumn.select()
                ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight


                ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                ThisAddIn.Application.Cells(1, 1).select()

            Catch ex As Exception

            End Try


            EndProgressBar()
            ' Rows are removed only when the details option is off and GFName is the summary name.
            If Rb_Details_Vch.Checked = True Then

            Else
                If GFName = "PurchaseRegister_Summary" Then
                    Try
                        ' Every row whose column F cell is blank inside the used range is deleted,
                        ' which drops rows whose amount went to grid cell 4 or was empty. When no
                        ' blank exists, Excel raises an error, which is ignored.
                        ThisAddIn.Application.ActiveSheet.Columns("F").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    Catch ex As Exception

                    End Try
                End If
            End If

            If Chk_Narration_Vch.Checked = True Then

            Else
                ' When narration is not wanted, headers are scanned from column 50 down to 1 and
                ' only the first "Narration" found is deleted. Columns beyond 50 are never
                ' checked.
                Try
                    ThisAddIn.Application.ActiveSheet.Cells.Select()
                    ThisAddIn.Application.ScreenUpdating = False
                    For col As Integer = 50 To 1 Step -1
                        Dim txtColValue = ThisAddIn.Application.ActiveSheet.Cells(1, col)


                        If txtColValue.Value = "Narration" Then
                            ThisAddIn.Application.ActiveSheet.Columns(col).Select()
                            ThisAddIn.Application.Selection.Delete()
                            Exit For
                        End If


                    Next col
                    ThisAddIn.Application.ScreenUpdating = True
                Catch ex As Exception

                End Try
            End If

            If Chk_PartyLedgerName_Vch.Checked = True Then

            Else
                Try
                    ThisAddIn.Application.ActiveSheet.Cells.Select()

                    ThisAddIn.Application.ScreenUpdating = False
                    ' The same scan runs for "Party Name" after the narration removal; it matches
                    ' by header text because that deletion may have shifted the columns left.
                    For col As Integer = 50 To 1 Step -1
                        Dim txtColValue = ThisAddIn.Application.ActiveSheet.Cells(1, col)


                        If txtColValue.Value = "Party Name" Then
                            ThisAddIn.Application.ActiveSheet.Columns(col).Select()
                            ThisAddIn.Application.Selection.Delete()
                            Exit For
                        End If


                    Next col
                    ThisAddIn.Application.ScreenUpdating = True
                Catch ex As Exception

                End Try
            End If

            ThisAddIn.Application.Cells(1, 1).select
            Try
                ' The temporary file from the parse fallback is removed whenever it exists,
                ' whether or not this run created it.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            Try
                ' Both calls share one Try, so a failure in HormoniseColName also skips
                ' HormoniseWorksheetName.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' The Excel settings below are restored after the form closes; they go through the
            ' shared ThisAddIn property, not the form's state.
            Me.Close()
            ThisAddIn.Application.DisplayAlerts = True
            ThisAddIn.Application.ScreenUpdating = True
        Catch ex As Exception
            ' Errors from the worksheet steps that have no Try of their own land here, such as
            ' adding the sheet, writing the headers or pasting. A sheet already added stays in the
            ' workbook, and alerts and screen updating are turned back on before the message is
            ' shown.
            EndProgressBar()

            ThisAddIn.Application.DisplayAlerts = True
            ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

            EndProgressBar()
            ThisAddIn.Application.DisplayAlerts = True
            ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End Try
    End Sub

End Class
