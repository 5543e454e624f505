' Pulls voucher data from Tally, turns each ledger line into a row of the form's grid, and then
' moves that grid onto a new Excel worksheet. The request text goes into RequestXML,
' Response_TallyRequest returns the raw reply, and the reply is cleaned with string replacements
' and a regex before it is loaded as XML. Each VOUCHER element gives one or more DGV_Display rows:
' one per entry found across three entry lists. The grid then reaches the sheet through the
' clipboard and is formatted, and columns or rows are dropped according to the form's check boxes
' and GFName. Excel alerts and screen updating are off for the whole run, and each exit path turns
' them back on.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Windows.Forms

Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs start to finish in one call. Early exits come from a bad date range, a failed or empty
    ''' Tally reply, a parse error, or an empty grid, and each shows a message except the empty
    ''' reply.
    ''' </summary>
    Sub SalesRegister()
        ' Both settings stay off until one of the exit paths below sets them back to True, so
        ' every new Exit Sub must restore them as well.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try
            ' Only the date parts are compared, so two times on the same day pass. The check runs
            ' before any request is sent to Tally.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                MessageBox.Show("Check the Start and End Period Dates.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            ' StartProgressBar is matched by an EndProgressBar call on every exit path below.
            StartProgressBar()

            Dim TallyResponse As String = Nothing
            ' RequestXML is cleared and then set from gReSecFld before Response_TallyRequest runs.
            ' If the assignment throws, RequestXML stays Nothing.
            RequestXML = Nothing


            Try
                Try
                    RequestXML = gReSecFld
                Catch ex As Exception

                End Try

                TallyResponse = Nothing
                ' Any exception thrown here lands in the catch at the end of this block, which
                ' reports it as a Tally connection error and exits.
                TallyResponse = Response_TallyRequest()

                Try
                    ' Removes every question mark from the reply. On a Nothing reply, Replace
                    ' throws, the error is ignored, and the check further down ends the method.
                    TallyResponse = TallyResponse.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    ' HttpReplace runs here and again just after this block, and errors from
                    ' either call are ignored.
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch exc As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Error in Tally Connection: " & exc.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try


            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' In Visual Basic a string compared with Nothing is also equal when it is empty, so
            ' both a Nothing reply and an empty reply stop the method here with no message.
            If TallyResponse = Nothing Then
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            Try
                Dim mt As String = TallyResponse
                ' Strips entity-encoded carriage returns and line feeds and every &quot;. As a
                ' result, field values carry no line breaks and lose any double quotes.
                Dim myReg As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim s As String = myReg.Replace(mt, "")
                TallyResponse = s
            Catch ex As Exception

            End Try

            Try
                ' Character 5 is a control character that XML 1.0 does not allow, so it is turned
                ' into a space before the text is loaded.
                TallyResponse = TallyResponse.Replace(ChrW(5), " ")
            Catch ex As Exception

            End Try


            Dim Doc As New XmlDocument

            Try
                Try
                    ' The text is parsed straight from memory first. If that fails, GetNewXMLFile
                    ' is given the text and the document is read from test_Db.XML under
                    ' pfFolderPath instead. A second failure falls to the catch that shows
                    ' ex.Message and exits.
                    Doc.Load(New StringReader(TallyResponse))
                Catch ex As Exception
                    Call GetNewXMLFile(TallyResponse)
                    Doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try


                Dim nodelist As XmlNodeList = Nothing


                ' The path is absolute, so only VOUCHER elements under
                ' ENVELOPE/BODY/DATA/TALLYMESSAGE are read. If none match, no rows are added and
                ' the method later shows its no-records message.
                nodelist = Doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/VOUCHER")

                For Each node As XmlNode In nodelist

                    Dim DateStr As String = Nothing
                    Dim VoucherType As String = Nothing
                    Dim VoucherNumber As String = Nothing
                    Dim PartyName As String = Nothing
                    Dim Narration As String = Nothing
                    Dim FinalDate As String = Nothing

                    ' Each field is read in its own Try. When a child element is missing,
                    ' SelectSingleNode gives Nothing and InnerText throws, which leaves just that
                    ' field Nothing and keeps the voucher.
                    Try
                        DateStr = node.SelectSingleNode("DATE").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        VoucherType = node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        VoucherNumber = node.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        PartyName = node.SelectSingleNode("PARTYNAME").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        Narration = node.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        ' DATE is read as yyyyMMdd. For "20240415", the pieces are day "15", month
                        ' "04" and year "2024", giving "15 " & getMonthName("04") & " 2024". A
                        ' Nothing or empty date skips this.
                        If DateStr IsNot Nothing AndAlso DateStr.Length >= 8 Then
                            FinalDate = CDate(DateStr.Substring(6, 2) & "/" & DateStr.Substring(4, 2) & "/" & DateStr.Substring(0, 4))
                            FinalDate = DateStr.Substring(6, 2) & " " & getMonthName(DateStr.Substring(4, 2)) & " " & DateStr.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        ' A DATE shorter than eight characters never reaches this block; it leaves the
                        ' date cell empty.
                        FinalDate = DateStr.Substring(6, 2) & " " & getMonthName(DateStr.Substring(4, 2)) & " " & DateStr.Substring(0, 4)
                    End Try

                    ' This first row holds the voucher's date, type, number, party and narration.
                    ' Ledger entries below either fill it or add rows after it.
                    DGV_Display.Rows.Add()
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = FinalDate
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = VoucherType
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VoucherNumber
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = PartyName
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = Narration
                    ' count tracks how many entries have been written for this voucher. The first
                    ' entry fills the row just added, and each later entry adds a new row that
                    ' repeats date, type, number and party but not the narration in cell 7.
                    Dim cA As XmlNodeList = node.SelectNodes("LEDGERENTRIES.LIST")
                    Dim count As Integer = 0
                    For Each chp As XmlNode In cA
                        If count = 0 Then
                            Dim ledname As String = ""
                            Dim ledamount As String = ""

                            ' LEDGERNAME is read before AMOUNT, so if LEDGERNAME is missing,
                            ' AMOUNT is never read either. The row then gets an empty name and the
                            ' amount stays "".
                            Try
                                ledname = chp.SelectSingleNode("LEDGERNAME").InnerText
                                ledamount = chp.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception
                            End Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledname
                            ' The amount's sign picks the column. With a "-" it goes to cell 4
                            ' with the sign removed; otherwise it goes to cell 5. For example,
                            ' "-1500.00" puts "1500.00" in cell 4, and "2500.00" puts "2500.00" in
                            ' cell 5.
                            If ledamount.Contains("-") Then
                                ' When the amount contains "=", only the text between the first
                                ' and second "=" is kept. For "x=-₹ 250", A1(1) is "-₹ 250", and
                                ' the Replace leaves "250".
                                If ledamount.Contains("=") Then
                                    Dim A1 As String() = ledamount.Split("=")
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = A1(1).Replace("-₹ ", "")
                                Else
                                    ' An empty amount contains no "-", so it goes to the else
                                    ' branch and writes "" into cell 5.
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = ledamount.Replace("-", "")
                                End If
                            Else
                                If ledamount.Contains("=") Then
                                    Dim A1 As String() = ledamount.Split("=")
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = A1(1).Replace(" ₹ ", "")
                                Else
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ledamount
                                End If
                            End If
                        Else
                            ' From the second entry on, every entry gets its own row at the end of
                            ' the grid. The cells below are written through RowCount - 1, which is
                            ' that new row.
                            DGV_Display.Rows.Add()
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = FinalDate
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = VoucherType
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VoucherNumber
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = PartyName
                            Dim ledname As String = ""
                            Dim ledamount As String = ""
                            Try
                                ledname = chp.SelectSingleNode("LEDGERNAME").InnerText
                                ledamount = chp.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception
                            End Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledname
                            If ledamount.Contains("-") Then
                                If ledamount.Contains("=") Then
                                    Dim A1 As String() = ledamount.Split("=")
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = A1(1).Replace("-₹ ", "")
                                Else
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = ledamount.Replace("-", "")
                                End If
                            Else
                                If ledamount.Contains("=") Then
                                    Dim A1 As String() = ledamount.Split("=")
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = A1(1).Replace(" ₹ ", "")
                                Else
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ledamount
                                End If
                            End If
                        End If
                        ' count is not reset before the next two lists. Their entries therefore
                        ' add new rows and fill the voucher's first row only when no earlier list
                        ' had any entries.
                        count = count + 1
                    Next

                    Try

                        ' A voucher with no LEDGERENTRIES.LIST children has count still 0, so its
                        ' first ALLLEDGERENTRIES.LIST entry fills the voucher's first row. If an
                        ' error occurs partway, the rest of this list is skipped, but rows already
                        ' added stay.
                        Dim cBxd As XmlNodeList = node.SelectNodes("ALLLEDGERENTRIES.LIST")
                        For Each chp As XmlNode In cBxd

                            If count = 0 Then
                                Dim ledname As String = ""
                                Dim ledamount As String = ""

                                Try
                                    ledname = chp.SelectSingleNode("LEDGERNAME").InnerText
                                    ledamount = chp.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledname
                                If ledamount.Contains("-") Then
                                    If ledamount.Contains("=") Then
                                        Dim A1 As String() = ledamount.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = A1(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = ledamount.Replace("-", "")
                                    End If
                                Else
                                    If ledamount.Contains("=") Then
                                        Dim A1 As String() = ledamount.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = A1(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ledamount
                                    End If
                                End If
                            Else
                                DGV_Display.Rows.Add()
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = FinalDate
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = VoucherType
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VoucherNumber
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = PartyName
                                Dim ledname As String = ""
                                Dim ledamount As String = ""
                                Try
                                    ledname = chp.SelectSingleNode("LEDGERNAME").InnerText
                                    ledamount = chp.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledname
                                If ledamount.Contains("-") Then
                                    If ledamount.Contains("=") Then
                                        Dim A1 As String() = ledamount.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = A1(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = ledamount.Replace("-", "")
                                    End If
                                Else
                                    If ledamount.Contains("=") Then
                                        Dim A1 As String() = ledamount.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = A1(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ledamount
                                    End If
                                End If
                            End If
                            count = count + 1
                        Next
                    Catch ex As Exception

                    End Try
                    Try
                        ' Reads the accounting allocations nested under each inventory entry, all
                        ' as one list in document order. They follow the same first-row or new-row
                        ' rule as the two lists above.
                        Dim dsr As XmlNodeList = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                        For Each rw As XmlNode In dsr
                            If count = 0 Then
                                Dim ledname As String = ""
                                Dim ledamount As String = ""

                                Try
                                    ledname = rw.SelectSingleNode("LEDGERNAME").InnerText
                                    ledamount = rw.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledname
                                If ledamount.Contains("-") Then
                                    If ledamount.Contains("=") Then
                                        Dim A1 As String() = ledamount.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = A1(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = ledamount.Replace("-", "")
                                    End If
                                Else
                                    If ledamount.Contains("=") Then
                                        Dim A1 As String() = ledamount.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = A1(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ledamount
                                    End If
                                End If
                            Else
                                DGV_Display.Rows.Add()
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = FinalDate
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = VoucherType
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VoucherNumber
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = PartyName
                                Dim ledname As String = ""
                                Dim ledamount As String = ""
                                Try
                                    ledname = rw.SelectSingleNode("LEDGERNAME").InnerText
                                    ledamount = rw.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledname
                                If ledamount.Contains("-") Then
                                    If ledamount.Contains("=") Then
                                        Dim A1 As String() = ledamount.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = A1(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = ledamount.Replace("-", "")
                                    End If
                                Else
                                    If ledamount.Contains("=") Then
                                        Dim A1 As String() = ledamount.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = A1(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ledamount
                                    End If
                                End If
                            End If
                            count = count + 1
                        Next
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception
                ' Errors not caught inside the loop, including a document that cannot be loaded,
                ' end the method here. Rows already added stay in the grid and no worksheet is
                ' created.
                EndProgressBar()
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

            Try
                ' A second pass over every row cleans both amount columns. Cell 4 loses any
                ' remaining "-", and then both cells keep only digits and ".". For example, "₹
                ' 1,250.50" becomes "1250.50". The values are still strings afterwards.
                Dim cc As Integer = DGV_Display.Rows.Count - 1
                For i As Integer = 0 To cc
                    If DGV_Display.Rows(i).Cells(4).Value IsNot Nothing Then
                        DGV_Display.Rows(i).Cells(4).Value = DGV_Display.Rows(i).Cells(4).Value.ToString.Replace("-", "")
                        Dim s As String = DGV_Display.Rows(i).Cells(4).Value
                        ' An empty string also compares equal to Nothing here, so empty cells skip
                        ' the character filter and are written back unchanged.
                        If s <> Nothing Then
                            Dim acceptable As String = "1234567890."

                            ' The loop walks the string it started with. Each rejected character
                            ' has every copy of it removed from s in one Replace, so repeated
                            ' characters are handled on their first appearance.
                            For Each c As Char In s
                                If Not acceptable.Contains(c) Then
                                    s = s.Replace(c, String.Empty)
                                End If
                            Next
                        End If
                        DGV_Display.Rows(i).Cells(4).Value = s
                    End If
                    If DGV_Display.Rows(i).Cells(5).Value IsNot Nothing Then
                        Dim s As String = DGV_Display.Rows(i).Cells(5).Value
                        If s <> Nothing Then
                            Dim acceptable As String = "1234567890."

                            For Each c As Char In s
                                If Not acceptable.Contains(c) Then
                                    s = s.Replace(c, String.Empty)
                                End If
                            Next
                        End If

                        DGV_Display.Rows(i).Cells(5).Value = s
                    End If
                Next
            Catch ex As Exception

            End Try
            DGV_Display.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Display.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            If GFName = "SalesRegister_Details" Then
                GFName = "SalesRegister_Details"
            End If
            If GFName = "SalesRegister_Summary" Then
                GFName = "SalesRegister_Summary"
            End If
            ' This check runs after parsing and cleaning. When no voucher produced a row, the user
            ' is told and no sheet is added.
            If DGV_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            ' The new sheet is placed after the sheet that was active and becomes the active
            ' sheet. Every ActiveSheet reference after this point works on it.
            Dim ws1 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim str As String = GFName
            Try
                Dim Ch As String = Nothing
                ' ListOfSheetNames turns GFName into the sheet name. If it fails, the sheet keeps
                ' the name Excel gave it.
                Ch = ListOfSheetNames(str)
                Globals.ThisAddIn.Application.ActiveSheet.Name = Ch
            Catch
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            ' Row 1 gets the grid's header texts in grid order, so grid column i lands in sheet
            ' column i + 1. This puts the two amount columns, indexes 4 and 5, in E and F.
            For i = 0 To DGV_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_Display.Columns(i).HeaderText.ToString
            Next

            With Globals.ThisAddIn.Application.ActiveSheet
                .range("A1").EntireRow.Font.Bold = True
            End With

            ' The grid is copied without headers as Unicode tab-separated text. SelectAll is
            ' needed for GetClipboardContent to include every cell. The text replaces what the
            ' user had on the clipboard, and the clipboard is emptied after the paste.
            DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_Display.SelectAll()
            Dim dataObject = DGV_Display.GetClipboardContent()
            If dataObject IsNot Nothing Then
                Dim data = TryCast(dataObject.GetData(DataFormats.UnicodeText), String)
                System.Windows.Forms.Clipboard.SetText(data, TextDataFormat.UnicodeText)
            End If
            With Globals.ThisAddIn.Application.ActiveSheet
                ' The paste range starts at A2 and ends on row RowCount + 1. For example, 120 grid
                ' rows fill rows 2 to 121 under the header.
                .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1).Select()
                .Paste()
            End With
            Clipboard.Clear()
            releaseObject1(Globals.ThisAddIn.Application.ActiveSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Row 2 is selected first so that FreezePanes keeps the header row in view while
            ' scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            With Globals.ThisAddIn.Application.ActiveSheet
                .Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                .Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                .cells(1, 1).EntireRow.font.bold = True
                .columns.autofit()

                Dim col As Object
                ' Every used column wider than 80 is narrowed to 80 and set to wrap text, so long
                ' names and narrations grow taller instead of wider.
                For col = 0 To .UsedRange.columns.count - 1
                    .cells(1, col + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        .cells(1, col + 1).entirecolumn.WrapText = True
                    End If
                    .cells(1, col + 1).select()
                Next
            End With

            ' Columns E and F hold the cleaned amounts from grid cells 4 and 5. The Comma style is
            ' applied to each in its own Try, so a failure on one does not block the other.
            Try
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Columns("E:E").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                End With
            Catch ex As Exception

            End Try
            Try
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Columns("F:F").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                End With
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                With Globals.ThisAddIn.Application.ActiveSheet
                    ' Right-aligns column A, then D, E and F. Application.Cells here refers to the
                    ' new active sheet.
                    .Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                End With
            Catch ex As Exception
            End Try

            ' When the details option is chosen, no rows are removed. Otherwise, for the summary
            ' name, every row whose column E is blank is deleted, which keeps only rows that
            ' carried a "-" amount. SpecialCells throws when there are no blanks, and that error
            ' is ignored.
            If Rb_Details.Checked = True Then
                GoTo TK1
            End If
            If GFName = "SalesRegister_Summary" Then
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                Catch ex As Exception
                End Try
            End If

TK1:
            ' The Narration column is deleted unless its box is checked. Row 1 is scanned from
            ' column 50 down to 1 so that deleting a column does not shift columns not yet
            ' checked. Headers past column 50 are not examined.
            If Chk_Narration.Checked = True Then
                GoTo TK2
            End If
            Try

                With Globals.ThisAddIn.Application.ActiveSheet
                    .Cells.Select()
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    For i = 50 To 1 Step -1
                        If (.Cells(1, i).Value = "Narration") Then
                            .Columns(i).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Next i
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End With
            Catch ex As Exception
            End Try
TK2:
            ' The Party Name column is removed the same way unless its box is checked. This runs
            ' after the Narration step, on the columns that remain.
            If Chk_PartyLedgerName.Checked = True Then
                GoTo TK3
            End If
            Try

                With Globals.ThisAddIn.Application.ActiveSheet
                    .Cells.Select()
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    For i = 50 To 1 Step -1
                        If (.Cells(1, i).Value = "Party Name") Then
                            .Columns(i).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Next i
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End With
            Catch ex As Exception
            End Try
TK3:
            Globals.ThisAddIn.Application.Cells(1, 1).select()
            EndProgressBar()
            Try
                ' Removes the fallback XML file whether or not this run created or used it. Errors
                ' from the delete are ignored.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Adds an AutoFilter to the region around A1, which uses the header row as the
                ' filter row.
                Globals.ThisAddIn.Application.Selection.AutoFilter()

            Catch ex As Exception

            End Try
            Try
                ' HormoniseWorksheetName runs only if HormoniseColName completes. An error from
                ' either one is ignored.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' Closing the form does not end this method, so the two settings below are still
            ' restored afterwards.
            Me.Close()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Catch ex As Exception
            ' Any error not caught elsewhere ends here. The progress bar is closed, alerts and
            ' screen updating are restored, and the message is shown, leaving any sheet already
            ' added in place.
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
        End Try
    End Sub


End Class
