' Builds a sales register worksheet from voucher XML returned by Response_TallyRequest. After
' checking the date range it fetches the response, strips encoded line breaks and quotes, and
' parses each VOUCHER node into rows of the grid DGV_Display_Vch, one row per ledger or
' accounting-allocation entry. The amounts are then reduced to digits and dots, and the grid is
' copied through the clipboard onto a new worksheet added after the active one. The sheet is then
' formatted, filtered and trimmed of optional columns. Excel alerts and screen updating are off
' during the run and are turned back on before the normal return and before the early returns for
' bad dates, an empty response or no rows.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop

Partial Public Class Frm_SalesReg_Basic
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole report in one pass, and the order of its steps matters. The grid must be
    ''' filled before it is copied, and the new sheet must be active before the header, paste and
    ''' formatting calls, because they all go through ActiveSheet. The summary row deletion also
    ''' runs before optional columns are removed, so that column E still holds the negative amounts.
    ''' </summary>
    Public Sub SalesRegister()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try

            ' Only the date parts are compared, so times on the pickers cannot make equal dates
            ' fail the check.
            If Dtp_StartDate_Vch.Value.Date > Dtp_EndDate_Vch.Value.Date Then
                MessageBox.Show("Check the Start and End Period Dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            STartProgressBar()
            Dim Response As String = Nothing
            ' RequestXML is cleared first so that, if reading gReSecFld throws, the request does
            ' not go out with a value left over from an earlier run.
            GlobalVariable1.RequestXML = Nothing
            Try
                Try
                    GlobalVariable1.RequestXML = gReSecFld
                Catch ex As Exception
                End Try
                Response = Nothing
                ' Only an exception from this call reaches the catch below, because the other
                ' steps in this block have their own empty catches.
                Response = Response_TallyRequest()
                Try
                    ' Every question mark in the response is removed. If Response is Nothing, the
                    ' call throws and is swallowed, and Response stays Nothing for the empty check
                    ' below.
                    Response = Response.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    ' HttpReplace runs here and again after this block. A failure in either call
                    ' is ignored and the run goes on.
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Reached when the request itself fails. The progress bar is stopped and the Excel
                ' settings are restored before the message, so Excel is left usable.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' In Visual Basic string comparison Nothing equals the empty string, so both a missing
            ' and an empty response end the run silently, with no message.
            If Response = vbNullString Then
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            Try
                ' If the regex step throws, Response keeps its earlier value and parsing goes
                ' ahead on it.
                Dim input As String = Response
                ' Encoded CR/LF sequences and &quot; are deleted before parsing. For example,
                ' "Line1&#13;&#10;Line2" becomes "Line1Line2", so multi-line narration lands in
                ' one cell.
                Dim rgx As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result As String = rgx.Replace(input, "")
                Response = result
            Catch ex As Exception

            End Try
            Try
                Dim XMLDoc1 As New XmlDocument
                Try
                    ' The response is parsed straight from memory first.
                    XMLDoc1.Load(New StringReader(Response))
                Catch ex As Exception
                    ' When the direct parse fails, the response goes to GetNewXMLFile and the
                    ' document is loaded from test_Db.XML under pfFolderPath instead. That file is
                    ' deleted near the end of the run. If this second load also throws, the outer
                    ' catch ends the run with the error message.
                    GetNewXMLFile(Response)
                    XMLDoc1.Load(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")

                End Try
                Dim XList As XmlNodeList
                ' The absolute path picks every VOUCHER under ENVELOPE/BODY/DATA/TALLYMESSAGE.
                ' Each one found adds at least one grid row, even if it has no ledger entries.
                XList = XMLDoc1.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/VOUCHER")
                For Each X1 As XmlNode In XList
                    ' Grid column layout used throughout: 0 date, 1 ledger name, 2 voucher type, 3
                    ' voucher number, 4 amounts containing a minus sign, 5 other amounts, 6 party
                    ' name, 7 narration.
                    Dim icm_Dated As String = Nothing
                    Dim VchTypeStr As String = Nothing
                    Dim VchNumStr As String = Nothing

                    Dim PartyNameStr As String = Nothing
                    Dim NarrationStr As String = Nothing
                    Dim FGHJVchDt As String = Nothing
                    ' Each field is read in its own Try. A missing element makes SelectSingleNode
                    ' return Nothing and InnerText throw, which leaves only that field Nothing
                    ' instead of dropping the voucher.
                    Try
                        icm_Dated = X1.SelectSingleNode("DATE").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        VchTypeStr = X1.SelectSingleNode("VOUCHERTYPENAME").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        VchNumStr = X1.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        PartyNameStr = X1.SelectSingleNode("PARTYLEDGERNAME").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        NarrationStr = X1.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        ' DATE is taken as yyyyMMdd. For "20240415" the first assignment holds the
                        ' CDate of "15/04/2024", and the second replaces it with "15 " &
                        ' getMonthName("04") & " 2024". If CDate throws under the current culture,
                        ' the catch builds the same text. A date shorter than 8 characters leaves
                        ' the cell empty.
                        If icm_Dated IsNot Nothing AndAlso icm_Dated.Length >= 8 Then
                            FGHJVchDt = CDate(icm_Dated.Substring(6, 2) & "/" & icm_Dated.Substring(4, 2) & "/" & icm_Dated.Substring(0, 4))
                            FGHJVchDt = icm_Dated.Substring(6, 2) & " " & getMonthName(icm_Dated.Substring(4, 2)) & " " & icm_Dated.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        FGHJVchDt = icm_Dated.Substring(6, 2) & " " & getMonthName(icm_Dated.Substring(4, 2)) & " " & icm_Dated.Substring(0, 4)

                    End Try
                    ' The first row of a voucher carries the narration. Its ledger name and amount
                    ' cells are filled by whichever entry is met first in the loops below.
                    DGV_Display_Vch.Rows.Add()
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(0).Value = FGHJVchDt
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(2).Value = VchTypeStr
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(3).Value = VchNumStr
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(6).Value = PartyNameStr
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(7).Value = NarrationStr

                    Dim XList1_Leg As XmlNodeList
                    XList1_Leg = X1.SelectNodes("LEDGERENTRIES.LIST")
                    ' Leg_Cnt is shared by all three entry loops. The first entry found in any of
                    ' the lists fills the row just added, and every later entry adds a new row.
                    ' For example, a voucher with no LEDGERENTRIES.LIST and three
                    ' ALLLEDGERENTRIES.LIST entries yields exactly three rows.
                    Dim Leg_Cnt As Integer = 0
                    For Each X1_Leg As XmlNode In XList1_Leg
                        If Leg_Cnt = 0 Then
                            Dim Led_NameStr As String = ""
                            Dim Led_AmttStr As String = ""
                            Try
                                ' Name and amount share one Try. If LEDGERNAME is missing, AMOUNT
                                ' is never read and both stay empty strings. If only AMOUNT is
                                ' missing, the name is kept.
                                Led_NameStr = X1_Leg.SelectSingleNode("LEDGERNAME").InnerText

                                Led_AmttStr = X1_Leg.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = Led_NameStr
                            ' A minus sign anywhere in the amount sends it to column 4, and
                            ' anything else goes to column 5. For example, "-1500.00" becomes
                            ' "1500.00" in column 4, and "2300.00" stays as it is in column 5.
                            If Led_AmttStr.Contains("-") Then
                                If Led_AmttStr.Contains("=") Then
                                    ' With an "=", only the text after the first "=" is kept. For
                                    ' "-10 = -₹ 800.00", Led_p(1) is " -₹ 800.00", and removing
                                    ' "-₹ " leaves " 800.00"; the leading space is dropped by the
                                    ' cleanup pass after parsing.
                                    Dim Led_p() As String = Led_AmttStr.Split("=")
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = Led_p(1).Replace("-₹ ", "")
                                Else
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = Led_AmttStr.Replace("-", "")
                                End If


                            Else
                                If Led_AmttStr.Contains("=") Then
                                    Dim Led_p() As String = Led_AmttStr.Split("=")
                                    ' Only a rupee sign with a space on each side is removed. For
                                    ' "10 = ₹ 800.00", Led_p(1) is " ₹ 800.00" and the result is
                                    ' "800.00".
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = Led_p(1).Replace(" ₹ ", "")

                                Else

                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = Led_AmttStr
                                End If
                            End If
                        Else
                            ' Later entries repeat the date, type, number and party on their own
                            ' row but leave the narration blank. This keeps each row filterable on
                            ' its own in the worksheet.
                            DGV_Display_Vch.Rows.Add()
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(0).Value = FGHJVchDt
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(2).Value = VchTypeStr
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(3).Value = VchNumStr
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(6).Value = PartyNameStr
                            Dim Led_NameStr As String = ""
                            Dim Led_AmttStr As String = ""
                            Try
                                Led_NameStr = X1_Leg.SelectSingleNode("LEDGERNAME").InnerText

                                Led_AmttStr = X1_Leg.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try
                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = Led_NameStr
                            If Led_AmttStr.Contains("-") Then
                                If Led_AmttStr.Contains("=") Then
                                    Dim Led_p() As String = Led_AmttStr.Split("=")
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = Led_p(1).Replace("-₹ ", "")
                                Else
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = Led_AmttStr.Replace("-", "")
                                End If


                            Else
                                If Led_AmttStr.Contains("=") Then
                                    Dim Led_p() As String = Led_AmttStr.Split("=")
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = Led_p(1).Replace(" ₹ ", "")

                                Else

                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = Led_AmttStr
                                End If
                            End If
                        End If
                        Leg_Cnt = Leg_Cnt + 1

                    Next
                    ' An exception inside this loop stops the remaining ALLLEDGERENTRIES entries
                    ' of this voucher only. The inventory allocations below are still read.
                    Try
                        Dim XList1_ALLLeg As XmlNodeList
                        XList1_ALLLeg = X1.SelectNodes("ALLLEDGERENTRIES.LIST")


                        For Each X1_Leg As XmlNode In XList1_ALLLeg
                            If Leg_Cnt = 0 Then
                                Dim Led_NameStr As String = ""
                                Dim Led_AmttStr As String = ""
                                Try
                                    Led_NameStr = X1_Leg.SelectSingleNode("LEDGERNAME").InnerText

                                    Led_AmttStr = X1_Leg.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = Led_NameStr
                                If Led_AmttStr.Contains("-") Then
                                    If Led_AmttStr.Contains("=") Then
                                        Dim Led_p() As String = Led_AmttStr.Split("=")
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = Led_p(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = Led_AmttStr.Replace("-", "")
                                    End If


                                Else
                                    If Led_AmttStr.Contains("=") Then
                                        Dim Led_p() As String = Led_AmttStr.Split("=")
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = Led_p(1).Replace(" ₹ ", "")

                                    Else

                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = Led_AmttStr
                                    End If
                                End If
                            Else
                                DGV_Display_Vch.Rows.Add()
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(0).Value = FGHJVchDt
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(2).Value = VchTypeStr
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(3).Value = VchNumStr
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(6).Value = PartyNameStr
                                Dim Led_NameStr As String = ""
                                Dim Led_AmttStr As String = ""
                                Try
                                    Led_NameStr = X1_Leg.SelectSingleNode("LEDGERNAME").InnerText

                                    Led_AmttStr = X1_Leg.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = Led_NameStr
                                If Led_AmttStr.Contains("-") Then
                                    If Led_AmttStr.Contains("=") Then
                                        Dim Led_p() As String = Led_AmttStr.Split("=")
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = Led_p(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = Led_AmttStr.Replace("-", "")
                                    End If


                                Else
                                    If Led_AmttStr.Contains("=") Then
                                        Dim Led_p() As String = Led_AmttStr.Split("=")
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = Led_p(1).Replace(" ₹ ", "")

                                    Else

                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = Led_AmttStr
                                    End If
                                End If
                            End If
                            Leg_Cnt = Leg_Cnt + 1

                        Next

                    Catch ex As Exception

                    End Try
                    Try
                        Dim XList1_ALLINVLeg As XmlNodeList
                        ' The path reaches into each inventory entry, so the accounting
                        ' allocations of all stock lines of the voucher are listed one after
                        ' another.
                        XList1_ALLINVLeg = X1.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")


                        For Each X1_Leg As XmlNode In XList1_ALLINVLeg
                            If Leg_Cnt = 0 Then
                                Dim Led_NameStr As String = ""
                                Dim Led_AmttStr As String = ""
                                Try
                                    Led_NameStr = X1_Leg.SelectSingleNode("LEDGERNAME").InnerText

                                    Led_AmttStr = X1_Leg.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = Led_NameStr
                                If Led_AmttStr.Contains("-") Then
                                    If Led_AmttStr.Contains("=") Then
                                        Dim Led_p() As String = Led_AmttStr.Split("=")
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = Led_p(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = Led_AmttStr.Replace("-", "")
                                    End If


                                Else
                                    If Led_AmttStr.Contains("=") Then
                                        Dim Led_p() As String = Led_AmttStr.Split("=")
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = Led_p(1).Replace(" ₹ ", "")

                                    Else

                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = Led_AmttStr
                                    End If
                                End If
                            Else
                                DGV_Display_Vch.Rows.Add()
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(0).Value = FGHJVchDt
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(2).Value = VchTypeStr
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(3).Value = VchNumStr
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(6).Value = PartyNameStr
                                Dim Led_NameStr As String = ""
                                Dim Led_AmttStr As String = ""
                                Try
                                    Led_NameStr = X1_Leg.SelectSingleNode("LEDGERNAME").InnerText

                                    Led_AmttStr = X1_Leg.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(1).Value = Led_NameStr
                                If Led_AmttStr.Contains("-") Then
                                    If Led_AmttStr.Contains("=") Then
                                        Dim Led_p() As String = Led_AmttStr.Split("=")
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = Led_p(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = Led_AmttStr.Replace("-", "")
                                    End If


                                Else
                                    If Led_AmttStr.Contains("=") Then
                                        Dim Led_p() As String = Led_AmttStr.Split("=")
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = Led_p(1).Replace(" ₹ ", "")

                                    Else

                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(5).Value = Led_AmttStr
                                    End If
                                End If
                            End If
                            Leg_Cnt = Leg_Cnt + 1

                        Next

                    Catch ex As Exception

                    End Try
                Next


            Catch ex As Exception
                ' Reached when loading the XML or building rows throws. The run is abandoned after
                ' the rows already added, and no worksheet is created.
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' Amount cleanup pass. It first removes minus signs from column 4, then keeps only
                ' digits and dots in columns 4 and 5. For example, "1,50,000.00 Dr" becomes
                ' "150000.00".
                For i As Integer = 0 To DGV_Display_Vch.Rows.Count - 1
                    If DGV_Display_Vch.Rows(i).Cells(4).Value IsNot Nothing Then
                        DGV_Display_Vch.Rows(i).Cells(4).Value = DGV_Display_Vch.Rows(i).Cells(4).Value.ToString().Replace("-", "")
                        ' The cell Value is an Object and is converted to String here. Calling
                        ' Replace on the loop character removes all of its occurrences at once.
                        ' The loop still walks the original string, because For Each took that
                        ' reference before the loop started.
                        Dim text As String = DGV_Display_Vch.Rows(i).Cells(4).Value
                        If text <> vbNullString Then
                            For Each c As Char In text
                                Select Case c
                                    Case "."c, "0"c To "9"c
                                    Case Else
                                        text = text.Replace(c, String.Empty)
                                End Select
                            Next
                        End If

                        DGV_Display_Vch.Rows(i).Cells(4).Value = text
                    End If
                    ' Column 5 gets no separate minus removal, but the digit-and-dot filter drops
                    ' minus signs anyway.
                    If DGV_Display_Vch.Rows(i).Cells(5).Value IsNot Nothing Then

                        Dim text As String = DGV_Display_Vch.Rows(i).Cells(5).Value

                        If text <> vbNullString Then
                            For Each c As Char In text
                                Select Case c
                                    Case "."c, "0"c To "9"c
                                    Case Else
                                        text = text.Replace(c, String.Empty)
                                End Select
                            Next
                        End If

                        DGV_Display_Vch.Rows(i).Cells(5).Value = text

                    End If
                Next
            Catch ex As Exception

            End Try

            DGV_Display_Vch.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Display_Vch.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            If GFName = "SalesRegister_Details" Then
                GFName = "SalesRegister_Details"
            End If
            If GFName = "SalesRegister_Summary" Then
                GFName = "SalesRegister_Summary"
            End If
            ' Zero rows means no VOUCHER nodes were found. The run ends before any sheet is added.
            If DGV_Display_Vch.RowCount = 0 Then
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            Dim newSheet As Object
            ' The new sheet is added after the active sheet and becomes the active sheet. Every
            ' later ActiveSheet reference in this method relies on that.
            newSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Item(Globals.ThisAddIn.Application.ActiveSheet.name))
            ' GFName is passed to ListOfSheetNames to choose the sheet name. If renaming throws,
            ' the sheet keeps the default name Excel gave it.
            Dim ReportName As String = GFName
            Try
                Dim ListOf As String = ListOfSheetNames(ReportName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = ListOf
            Catch

            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try

            For cols = 0 To DGV_Display_Vch.Columns.Count - 1
                ' The header row is written from the grid column headers, which is why the copy
                ' below leaves header text out.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, cols + 1) = DGV_Display_Vch.Columns(cols).HeaderText.ToString()
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' The grid is copied as Unicode tab-separated text through the system clipboard
                ' and pasted at A2. With 8 columns and 120 rows, the target is "A2:" &
                ' ConvertToLetter(8) & "121". The user's clipboard contents are replaced and then
                ' cleared.
                DGV_Display_Vch.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display_Vch.SelectAll()
                Dim strfile As String = TryCast(DGV_Display_Vch.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(strfile, TextDataFormat.UnicodeText)
                .Range("A2:" & ConvertToLetter(DGV_Display_Vch.ColumnCount) & DGV_Display_Vch.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            ' xlWorkSheet is released here, and the rest of the method works through ActiveSheet
            ' instead.
            releaseObject1(xlWorkSheet)
            'Color index property 
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            'Autofit columns 
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            'Alignment 
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            'Freeze panes 
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            'Table header alignment 
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            'Width in the cells 
            For colIndex As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIndex + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIndex + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIndex + 1).select
            Next
            Try
                ' Columns E and F hold grid columns 4 and 5, the two amount columns, so the Comma
                ' number style applies to them.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            'Formating 
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            ' Columns A (date), D (voucher number), E and F are right-aligned. Application.Cells
            ' refers to the active sheet, which is the new report sheet.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 1).select
            Catch ex As Exception

            End Try


            ' In summary mode every row whose column E is blank is deleted, leaving only rows with
            ' an amount that had a minus sign. SpecialCells throws when there are no blank cells,
            ' and that case is ignored. This step must run before the column deletions below, or
            ' column E could hold other data.
            If Rb_Details_Vch.Checked = True Then

            Else
                If GFName = "SalesRegister_Summary" Then

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow().Delete()
                    Catch ex As Exception

                    End Try
                End If
            End If
            If Chk_Narration_Vch.Checked = True Then

            Else

                Try
                    ' The header row is scanned from column 50 down to column 1, so deleting a
                    ' column never shifts a column still waiting to be checked. Every column
                    ' headed "Narration" is removed.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    For i = 50 To 1 Step -1
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Narration" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Next
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                Catch ex As Exception
                End Try

            End If
            If Chk_PartyLedgerName_Vch.Checked = True Then

            Else

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    ' The same right-to-left scan removes every "Party Name" column. Both optional
                    ' columns sit to the right of E and F, so the amount formatting stays on the
                    ' right columns.
                    For i = 50 To 1 Step -1
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Party Name" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Next
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                Catch ex As Exception
                End Try
            End If

            Globals.ThisAddIn.Application.Cells(1, 1).select
            EndProgressBar()
            Try
                ' The fallback XML file is deleted whether or not the fallback load was used in
                ' this run.
                If File.Exists(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                    File.Delete(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter is applied to the region around A1, which covers the header row and
                ' the pasted data.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' The form is closed before the Excel settings are restored, so those restore lines
            ' still run after Close.
            Me.Close()
            'Undo Excel Default Setting 
            Globals.ThisAddIn.Application.DisplayAlerts = True
            'Undo Excel Default Setting 
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        Catch ex As Exception
            ' Catch-all for any failure not handled above. It restores the Excel settings and
            ' shows the error text.
            EndProgressBar()
            'Undo Excel Default Setting 
            Globals.ThisAddIn.Application.DisplayAlerts = True
            'Undo Excel Default Setting 
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
        End Try
    End Sub

End Class
