' Fetches stock figures as XML through Response_TallyRequest, turns them into rows of a
' DataGridView, and then moves the grid onto a new formatted Excel worksheet. StockSummary is the
' only method and runs in one pass. It requests and cleans the text, then parses it into one grid
' row per stock entry. It stops if the grid is empty; otherwise it pastes the grid under a header
' row, formats and names the sheet, and closes the form. GFName picks which of four report blocks
' writes rows, while the item-wise/grouped and detail/summary radio buttons pick where skipped
' entries jump, so both must describe the same report. Excel screen updating and alerts are
' switched off at the start and switched back on at every exit path of the method.
Imports System.Data
Imports System.Windows.Forms
Imports System.IO
Imports System.Xml
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Management
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports System.Xml.XPath

Partial Public Class Frm_StockSummaryItemwiseGroup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads gReSecFld as the request, GFName as the report key and the radio buttons as the
    ''' layout, and writes into DGV_Display, the active workbook and the clipboard. Each row writes
    ''' cells 0 to 15, so DGV_Display must already have at least 16 columns. Every cell write sits
    ''' in its own Try, so a failing cell stays empty while the rest of the row is still filled.
    ''' </summary>
    Public Sub StockSummary()
        Try
            ' With these off, Excel neither redraws on each COM call nor raises prompts while
            ' sheets are added and renamed; each exit below turns both back on before leaving.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            ' The progress bar started here is ended through EndProgressBar on every exit,
            ' including the early ones.
            STartProgressBar()
            Dim Data As String = Nothing


            ' Cleared first so that if reading gReSecFld throws, RequestXML is left as Nothing
            ' rather than keeping a value from an earlier run.
            RequestXML = Nothing

            Try
                Try
                    RequestXML = gReSecFld
                Catch ex As Exception

                End Try
                Data = Nothing
                ' Response_TallyRequest returns the raw response text; an exception from it lands
                ' in the outer Catch below, which reports a connection error and exits before any
                ' parsing.
                Data = Response_TallyRequest()
                Try
                    ' Every "?" is removed from the text; on a Nothing response Replace throws,
                    ' the empty Catch keeps Data as Nothing, and the Nothing check further down
                    ' then ends the run quietly.
                    Data = Data.Replace("?", "")
                Catch ex As Exception
                End Try

                Try
                    ' HttpReplace runs here and again right after this block; errors from either
                    ' call are ignored.
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' Connection failure path: the progress bar and Excel settings are restored before
                ' the message box so Excel is usable while the message is shown.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' For this report key the response carries SSBATCHNAME and SSGODOWN elements; renaming
            ' them to DSPACCNAME and DSPDISPNAME lets the one parser below read all four reports
            ' by the same element names. None of the patterns holds a regex metacharacter, so each
            ' Replace is a plain substitution of every occurrence.
            If GFName = "Stock_Ledgerwise_Det" Then
                Try
                    Dim str1 As String = Data
                    ' Opening and closing tags are renamed in separate steps, and both halves of
                    ' each pair must succeed, otherwise the start and end tag names differ and
                    ' XmlDocument.Load rejects the text.
                    Dim regex1 As Regex = New Regex("<SSBATCHNAME>", RegexOptions.Compiled)
                    Dim replacestr1 As String = "<DSPACCNAME>"
                    Data = regex1.Replace(str1, replacestr1)
                Catch ex As Exception
                End Try

                Try
                    Dim str1 As String = Data
                    Dim regex1 As Regex = New Regex("</SSBATCHNAME>", RegexOptions.Compiled)
                    Dim replacestr1 As String = "</DSPACCNAME>"
                    Data = regex1.Replace(str1, replacestr1)
                Catch ex As Exception
                End Try

                Try
                    Dim str1 As String = Data
                    Dim regex1 As Regex = New Regex("<SSGODOWN>", RegexOptions.Compiled)
                    Dim replacestr1 As String = "<DSPDISPNAME>"
                    Data = regex1.Replace(str1, replacestr1)
                Catch ex As Exception
                End Try

                Try
                    Dim str1 As String = Data
                    Dim regex1 As Regex = New Regex("</SSGODOWN>", RegexOptions.Compiled)
                    Dim replacestr1 As String = "</DSPDISPNAME>"
                    Data = regex1.Replace(str1, replacestr1)
                Catch ex As Exception
                End Try
            End If

            ' In VB a String compared to Nothing with = is also true for "", so both a null and an
            ' empty response end here without any message.
            If Data = Nothing Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            Try
                Dim str As String = Data
                ' Encoded line breaks and &quot; are dropped, so names reach the cells on one line
                ' and without quote marks. The combined &#13;&#10; pair is listed first so it is
                ' removed as one match.
                Dim regex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim replacestr As String = ""
                Data = regex.Replace(str, replacestr)
            Catch ex As Exception
            End Try

            Try
                ' Chr(5) is a control character that XML 1.0 does not allow in text; turning it
                ' into a space lets the parse below accept the response.
                Data = Data.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try

            Try
                Dim xmlReader As XmlDocument = New XmlDocument
                Try
                    ' First parse attempt reads the cleaned string directly from memory.
                    xmlReader.Load(New StringReader(Data))
                Catch ex As Exception
                    ' When the string will not parse, GetNewXMLFile is given the data and the
                    ' fixed file test_Db.XML under pfFolderPath is loaded instead. If that second
                    ' Load also fails, the outer Catch further down shows the message and exits.
                    GetNewXMLFile(Data)

                    xmlReader.Load(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                ' These hold one stock entry's fields as the text read from the XML; nothing is
                ' converted to a number, so signs are handled by string edits when the cells are
                ' written.
                Dim DSPACCName As String = Nothing
                Dim TotalList1 As New ArrayList
                Dim ClosingList1 As String = Nothing
                Dim TotalList2 As New ArrayList
                Dim ClosingList2 As String = Nothing
                Dim TotalList As New ArrayList
                Dim StockAccName As String = Nothing
                Dim OPQty As String = Nothing
                Dim OPRate As String = Nothing
                Dim OPAmt As String = Nothing
                Dim INQty As String = Nothing
                Dim INRate As String = Nothing
                Dim INAmt As String = Nothing
                Dim OutQty As String = Nothing
                Dim OutRate As String = Nothing
                Dim OutAmt As String = Nothing
                Dim OutCons As String = Nothing
                Dim OutCons1 As String = Nothing
                Dim OutGRSProft As String = Nothing
                Dim OutGRSProftPer As String = Nothing
                Dim CLSQty As String = Nothing
                Dim CLSRate As String = Nothing
                Dim CLSAmt As String = Nothing


                ' "/ENVELOPE" is an absolute path, so it matches only the document root and only
                ' when the root is named ENVELOPE; any other root gives no rows and leads to the
                ' "No Records" message.
                For Each nodeSearch As XmlNode In xmlReader.DocumentElement.SelectNodes("/ENVELOPE")
                    ' ctr_title is the position of the current DSPACCNAME among its siblings,
                    ' counted from 0.
                    Dim ctr_title As Integer = 0

                    ' DSPACCNAME and DSPSTKINFO are both direct children of ENVELOPE rather than
                    ' nested, so a name and its stock figures are linked only by their order in
                    ' the document.
                    For Each node As XmlNode In nodeSearch.SelectNodes("DSPACCNAME")

                        DSPACCName = Nothing
                        Try
                            ' If a name has no DSPDISPNAME child, SelectSingleNode returns Nothing
                            ' and InnerText throws; DSPACCName stays Nothing and the row is still
                            ' written with an empty first cell.
                            DSPACCName = node.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception
                        End Try


                        ' ctr_Stock_detail counts the DSPSTKINFO entries seen so far for this name
                        ' and restarts at 0 for every name.
                        Dim ctr_Stock_detail As Integer = 0

                        ' Every DSPSTKINFO in the envelope is walked again for each name, and only
                        ' the one whose position equals ctr_title is written. For example, with
                        ' names A, B, C and entries S0, S1, S2, name B (ctr_title 1) skips S0,
                        ' writes S1 and skips S2. The work therefore grows with names times
                        ' entries.
                        For Each node2 As XmlNode In nodeSearch.SelectNodes("DSPSTKINFO")


                            ' Each radio-button pair jumps to the label inside its own report
                            ' block, where the counter advances without writing a row. If none of
                            ' the four pairs is checked, nothing is skipped and every stock entry
                            ' is written under every name. The jump target comes from the radio
                            ' buttons, but the block that writes comes from GFName, so the
                            ' one-to-one pairing holds only when both select the same report.
                            If Rb_ItemWise.Checked = True And Rb_Details.Checked = True Then
                                If Not ctr_title = ctr_Stock_detail Then
                                    GoTo Next_step
                                End If
                            ElseIf Rb_ItemWise.Checked = True And Rb_Summary.Checked = True Then
                                If Not ctr_title = ctr_Stock_detail Then
                                    GoTo Next_step1
                                End If
                            ElseIf Rb_Grouped.Checked = True And Rb_Details.Checked = True Then
                                If Not ctr_title = ctr_Stock_detail Then
                                    GoTo Next_step2
                                End If
                            ElseIf Rb_Grouped.Checked = True And Rb_Summary.Checked = True Then
                                If Not ctr_title = ctr_Stock_detail Then
                                    GoTo Next_step3
                                End If
                            End If

                            ' All fields are reset so that a tag missing from this entry leaves
                            ' its cell empty instead of repeating the previous entry's value.
                            OPQty = Nothing : OPRate = Nothing : OPAmt = Nothing : INQty = Nothing : INRate = Nothing : INAmt = Nothing
                            OutQty = Nothing : OutRate = Nothing : OutAmt = Nothing : OutCons = Nothing : OutGRSProft = Nothing : OutGRSProftPer = Nothing
                            CLSQty = Nothing : CLSRate = Nothing : CLSAmt = Nothing
                            Try
                                ' Each field is read in its own Try: a missing element makes
                                ' InnerText throw on Nothing, and only that one field stays
                                ' Nothing.
                                OPQty = node2.SelectSingleNode("DSPSTKOP/DSPOPQTY").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                OPRate = node2.SelectSingleNode("DSPSTKOP/DSPOPRATE").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                OPAmt = node2.SelectSingleNode("DSPSTKOP/DSPOPAMTA").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                INQty = node2.SelectSingleNode("DSPSTKIN/DSPINQTY").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                INRate = node2.SelectSingleNode("DSPSTKIN/DSPINRATE").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                INAmt = node2.SelectSingleNode("DSPSTKIN/DSPDRAMTA").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                OutQty = node2.SelectSingleNode("DSPSTKOUT/DSPOUTQTY").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                OutRate = node2.SelectSingleNode("DSPSTKOUT/DSPOUTRATE").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                OutAmt = node2.SelectSingleNode("DSPSTKOUT/DSPNETTCRAMTA").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                OutCons = node2.SelectSingleNode("DSPSTKOUT/DSPCONSAMT").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                OutGRSProft = node2.SelectSingleNode("DSPSTKOUT/DSPGPAMT").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                OutGRSProftPer = node2.SelectSingleNode("DSPSTKOUT/DSPGPPERC").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                CLSQty = node2.SelectSingleNode("DSPSTKCL/DSPCLQTY").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                CLSRate = node2.SelectSingleNode("DSPSTKCL/DSPCLRATE").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                CLSAmt = node2.SelectSingleNode("DSPSTKCL/DSPCLAMTA").InnerText
                            Catch ex As Exception

                            End Try

                            ' Cells 0 to 15 take DSPACCName followed by the fifteen fields in the
                            ' order they were read above; the three other report blocks write this
                            ' same layout and apply the same sign handling.
                            If GFName = "Stock_Ledgerwise_Det" Then

                                ' A row is added first and then filled through RowCount - 1, which
                                ' relies on the new row being the last row in the grid.
                                DGV_Display.Rows.Add()

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = DSPACCName
                                Catch ex As Exception
                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = OPQty
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = OPRate
                                Catch ex As Exception
                                End Try

                                Try
                                    ' Removing "-" writes the amount without its sign, so
                                    ' "-2500.00" becomes "2500.00"; a Nothing amount throws and
                                    ' the cell stays empty.
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = OPAmt.Replace("-", "")
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = INQty
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = INRate
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = INAmt.Replace("-", "")
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = OutQty
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = OutRate
                                Catch ex As Exception

                                End Try

                                Try
                                    ' OutAmt and OutCons lose any minus sign the same way, while
                                    ' the two gross profit fields written next keep their sign
                                    ' unchanged.
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = OutAmt.Replace("-", "")
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = OutCons.Replace("-", "")
                                Catch ex As Exception

                                End Try

                                Try
                                    ' Written as read, so a negative gross profit keeps its minus
                                    ' sign, unlike the amount columns.
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(11).Value = OutGRSProft
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(12).Value = OutGRSProftPer
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(13).Value = CLSQty
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(14).Value = CLSRate
                                Catch ex As Exception

                                End Try
                                Try
                                    ' The closing amount is the only value whose sign is flipped
                                    ' rather than dropped: "-1800.00" becomes "1800.00", "1800.00"
                                    ' becomes "-1800.00", and "" stays "". A Nothing value throws
                                    ' at Contains and leaves the cell empty.
                                    If CLSAmt.Contains("-") Then
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(15).Value = CLSAmt.Replace("-", "")
                                    Else
                                        If CLSAmt = "" Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(15).Value = ""
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(15).Value = "-" + CLSAmt
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
' Reached both after writing a row and through the skip jump; either way the entry counter goes up
' by one, and the jump to last_step passes the group blocks, which test a different GFName.
Next_step:
                                ctr_Stock_detail += 1
                                GoTo last_step
                            End If
                            ' The ledger-wise summary uses the same cell layout and sign rules as
                            ' the detail block above; only the report key differs.
                            If GFName = "Stock_Ledgerwise_Sum" Then
                                DGV_Display.Rows.Add()

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = DSPACCName
                                Catch ex As Exception
                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = OPQty
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = OPRate
                                Catch ex As Exception
                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = OPAmt.Replace("-", "")
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = INQty
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = INRate
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = INAmt.Replace("-", "")
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = OutQty
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = OutRate
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = OutAmt.Replace("-", "")
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = OutCons.Replace("-", "")
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(11).Value = OutGRSProft
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(12).Value = OutGRSProftPer
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(13).Value = CLSQty
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(14).Value = CLSRate
                                Catch ex As Exception

                                End Try
                                Try
                                    If CLSAmt.Contains("-") Then
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(15).Value = CLSAmt.Replace("-", "")
                                    Else
                                        If CLSAmt = "" Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(15).Value = ""
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(15).Value = "-" + CLSAmt
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
' Falls through into last_step; neither group block matches this GFName, so the loop goes on to
' the next entry.
Next_step1:
                                ctr_Stock_detail += 1
                            End If

last_step:
                            ' The group detail block writes the same sixteen-cell layout; the
                            ' Continue For after its label keeps the group summary block from
                            ' running for the same entry.
                            If GFName = "Stock_Group_Details" Then
                                DGV_Display.Rows.Add()

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = DSPACCName
                                Catch ex As Exception
                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = OPQty
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = OPRate
                                Catch ex As Exception
                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = OPAmt.Replace("-", "")
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = INQty
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = INRate
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = INAmt.Replace("-", "")
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = OutQty
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = OutRate
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = OutAmt.Replace("-", "")
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = OutCons.Replace("-", "")
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(11).Value = OutGRSProft
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(12).Value = OutGRSProftPer
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(13).Value = CLSQty
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(14).Value = CLSRate
                                Catch ex As Exception

                                End Try
                                Try
                                    If CLSAmt.Contains("-") Then
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(15).Value = CLSAmt.Replace("-", "")
                                    Else
                                        If CLSAmt = "" Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(15).Value = ""
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(15).Value = "-" + CLSAmt
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
Next_step2:
                                ctr_Stock_detail += 1
                                ' Moves straight to the next DSPSTKINFO, both after a written row
                                ' and after a skip jump to Next_step2.
                                Continue For
                            End If

                            ' Last of the four report blocks; Next_step3 inside it is the skip
                            ' target for the grouped-summary radio pair.
                            If GFName = "Stock_Group_Sum" Then
                                DGV_Display.Rows.Add()

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = DSPACCName
                                Catch ex As Exception
                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = OPQty
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = OPRate
                                Catch ex As Exception
                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = OPAmt.Replace("-", "")
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = INQty
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = INRate
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = INAmt.Replace("-", "")
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = OutQty
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = OutRate
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = OutAmt.Replace("-", "")
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = OutCons.Replace("-", "")
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(11).Value = OutGRSProft
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(12).Value = OutGRSProftPer
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(13).Value = CLSQty
                                Catch ex As Exception

                                End Try

                                Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(14).Value = CLSRate
                                Catch ex As Exception

                                End Try
                                Try
                                    If CLSAmt.Contains("-") Then
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(15).Value = CLSAmt.Replace("-", "")
                                    Else
                                        If CLSAmt = "" Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(15).Value = ""
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(15).Value = "-" + CLSAmt
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
Next_step3:
                                ctr_Stock_detail += 1
                            End If
                        Next
                        ' Incremented only after all stock entries have been scanned, so the next
                        ' name pairs with the next entry position.
                        ctr_title += 1
                    Next

                Next
            Catch ex As Exception
                ' Any parse or grid failure ends the run here; rows already added remain in
                ' DGV_Display and no sheet is created.
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

            ' An empty grid means no stock entry was written, so the workbook is left untouched.
            If DGV_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            ' Worksheets.Add takes Before, After, Count and Type; passing the active sheet as
            ' After places the new sheet right after it, and the new sheet becomes the ActiveSheet
            ' that every later call works on.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), System.Reflection.Missing.Value, System.Reflection.Missing.Value)

            ' ListOfSheetNames gives the sheet name for the report key; if the lookup or the
            ' rename throws, the sheet keeps Excel's default name.
            Dim sheetKey As String = GFName
            Try
                Dim rename As String
                rename = ListOfSheetNames(sheetKey)
                Globals.ThisAddIn.Application.ActiveSheet.Name = rename
            Catch ex As Exception
            End Try

            Try
                Delimiters()
            Catch ex As Exception
            End Try
            ' Row 1 gets the grid's header texts in column order, so the data pasted below lines
            ' up under them.
            For Col_Index As Integer = 0 To DGV_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, Col_Index + 1) = DGV_Display.Columns(Col_Index).HeaderText.ToString
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' The headers are already in row 1, so the copy leaves them out. The grid goes
                ' through the clipboard as tab-separated Unicode text and is pasted in one step
                ' instead of writing every cell through COM.
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display.SelectAll()
                Dim s2 As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                System.Windows.Forms.Clipboard.SetText(s2, TextDataFormat.UnicodeText)
                ' The target runs from A2 to the column letter for ColumnCount on row RowCount +
                ' 1. With 16 columns and 40 grid rows the block ends on row 41, one below the
                ' grid's row count because row 1 holds the headers.
                .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, misValue).Select()
                .Paste()
                ' SetText above replaced whatever the user had on the clipboard, and this call
                ' empties it, so the clipboard holds nothing after the run.
                System.Windows.Forms.Clipboard.Clear()
            End With
            ' Releases the COM reference kept in xlWorkSheet; later steps reach the sheet through
            ' ActiveSheet again.
            releaseObject1(xlWorkSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ' The whole used range is set to top and left alignment first; the header row and the
            ' column ranges further down override parts of this.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

            ' Selecting row 2 before FreezePanes freezes everything above it, so the header row
            ' stays in view while the data scrolls.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Dim o As Object
            ' Each used column is first auto-fitted and then capped at width 80 with wrapping
            ' turned on, so a very long text grows the row height instead of the column width. The
            ' loop variable o is an Object and works as a number here.
            For o = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, o + 1).entirecolumn.select

                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, o + 1).entirecolumn.WrapText = True

                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, o + 1).select
            Next
            Try
                ' EmpCol runs after the widths are set and before the column alignment below; any
                ' error from it is ignored.
                EmpCol()
            Catch ex As Exception

            End Try

            Try
                ' Columns A to C are left aligned and D to Z right aligned; these are fixed
                ' letters, not derived from the grid's column count.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:Z2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' Scans header cells from column 50 down to 1 and gives the Comma style to each
                ' column whose header matches one of the listed rate, value, cons and profit
                ' captions exactly. Any other caption, and any header past column 50, keeps its
                ' format.
                For i As Integer = 50 To 1 Step -1
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Op Rate" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Op Value" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Inwards Rate" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Inwards Value" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Outwards Rate" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Outwards Value" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Outwards Cons" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Outwards Grs Profit" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Cls Rate" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Cls Value" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If
                Next
                ' Screen updating comes back on here only if the scan finishes; the final restore
                ' at the end of the method covers the case where it throws.
                Globals.ThisAddIn.Application.ScreenUpdating = True
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Try
                ' This last alignment step leaves row 1 left aligned, replacing the centering
                ' applied to the header row earlier, so its place after that step decides the
                ' final look.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            ' The progress bar ends before the file clean-up and the renaming helpers run.
            EndProgressBar()
            Try
                ' Removes the fallback file at the same path that the second parse attempt loads;
                ' if the file is absent nothing happens, and a failed delete is ignored.
                If File.Exists(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML") Then File.Delete(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
            Catch ex As Exception

            End Try
            Try
                ' Both helpers run after the sheet is filled and formatted; they share one Try, so
                ' if HormoniseColName throws, HormoniseWorksheetName is skipped.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' The form closes only on this successful path; every early exit above leaves it open.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' Catches anything not handled inside, such as a failing Worksheets.Add or paste. It
            ' restores Excel's settings and shows the message, and the form stays open.
            EndProgressBar()

            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
        End Try
    End Sub
End Class
