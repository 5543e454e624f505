' Turns the data rows of worksheet actSheet into a Tally XML import envelope of ledger masters,
' either altering existing ledgers (UpdateLedger) or creating new ones (createLedger). Both
' methods follow the same path. They activate the sheet and switch off Excel screen updating and
' alerts, call change_symbol before reading any cell, build one TALLYMESSAGE per row below the
' header, and call undo_change_symbol afterwards. The finished text is written to a timestamped
' .xml file when rb_XML or AsXMlData is set, and is otherwise handed to TallyPushData. Form state
' shared by both includes processThread for progress, savePAth, exitStatus, and all, which picks
' the confirmation dialog and whether screen updating and alerts are restored.
Imports System.IO
Imports WINCER_PF
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_ImportLedgers
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one Alter request per row from row 2 down to the last used row, reading 34 columns.
    ''' Column 1 holds the ledger to alter and column 2 the name to write. On success and on error
    ''' alike it ends the same way: symbols restored, columns from AI rightward deleted, and the
    ''' form closed.
    ''' </summary>
    Private Sub UpdateLedger()
        Try

            ' Every later read and selection goes through ActiveSheet, so this activation decides
            ' which sheet is converted.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(actSheet).Activate()


            processThread.Show("Altering Ledgers...Please wait.")

            ' Every variable filled from a cell is reassigned for each row, so no value carries
            ' over from the previous ledger.
            Dim Ledger As String = Nothing
            Dim head As String = Nothing
            Dim aliases As String = Nothing
            Dim Group As String = Nothing
            Dim Add1 As String = Nothing
            Dim add2 As String = Nothing
            Dim Add3 As String = Nothing
            Dim Add4 As String = Nothing
            Dim cntry As String = Nothing
            Dim st As String = Nothing
            Dim pc As String = Nothing
            Dim cntct As String = Nothing
            Dim phone As String = Nothing
            Dim mobile As String = Nothing
            Dim fx As String = Nothing
            Dim mail As String = Nothing
            Dim cnt_pl As String = Nothing
            Dim web As String = Nothing
            Dim it_no As String = Nothing
            Dim gst_no As String = Nothing
            Dim ts_no As String = Nothing
            Dim uvat As String = Nothing
            Dim vc As String = Nothing
            Dim gst_gst_itcn As String = Nothing
            Dim gst_type As String = Nothing
            Dim hsn_mas As String = Nothing
            Dim hsn As String = Nothing
            Dim igst As String = Nothing
            Dim cgst As String = Nothing
            Dim sgst As String = Nothing
            Dim cess As String = Nothing
            Dim Openig As Double = 0.0
            Dim Drcr As String = Nothing
            Dim xs As Integer = 1
            Dim ledpath As String = Nothing
            Dim aep As String = Nothing
            Dim ips As String = Nothing

            ' These stay off while the sheet is read; at the end they are restored only when all
            ' is False.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' Runs after alerts are switched off and before the used range is measured, so the row
            ' count below reflects the sheet as SortDataInorder leaves it.
            SortDataInorder()


            Dim itno As Double = 0
            ' The loop uses this count as the last row number, which matches the sheet only when
            ' the used range starts at row 1.
            xs = CType(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count, Integer)
            ' The integer is compared with the string "0" through late conversion. A zero count
            ' exits before any XML is built and restores screen updating and alerts regardless of
            ' all.
            If xs = "0" Then
                MessageBox.Show("No Records to import in tally.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
            ledpath = Globals.ThisAddIn.Application.ActiveWorkbook.Path
            Dim xmldata As String = ""
            ' The envelope header and the DATA opening are written once; each row adds a
            ' TALLYMESSAGE, and the closing tags are appended after the loop.
            xmldata = xmldata & "<ENVELOPE>" & vbNewLine
            xmldata = xmldata & "<HEADER>" & vbNewLine
            xmldata = xmldata & "<VERSION>1</VERSION>" & vbNewLine
            xmldata = xmldata & "<TALLYREQUEST>Import</TALLYREQUEST>" & vbNewLine
            xmldata = xmldata & "<TYPE>Data</TYPE>" & vbNewLine
            xmldata = xmldata & "<ID>All Masters</ID>" & vbNewLine
            xmldata = xmldata & "</HEADER>" & vbNewLine
            xmldata = xmldata & "<BODY>" & vbNewLine
            xmldata = xmldata & "<DESC>" & vbNewLine
            xmldata = xmldata & "<STATICVARIABLES>" & vbNewLine
            xmldata = xmldata & "<IMPORTDUPS>@@DupIgnoreCombine</IMPORTDUPS>" & vbNewLine
            xmldata = xmldata & "</STATICVARIABLES>" & vbNewLine
            xmldata = xmldata & "</DESC>" & vbNewLine
            xmldata = xmldata & "<DATA>" & vbNewLine

            ' Must run before the cells are read. Both the normal end and the Catch call
            ' undo_change_symbol, so the sheet is restored either way.
            change_symbol()
            Dim i As Double = 1
            ' i is incremented before any read, so the rows processed are 2 to xs. For example, xs
            ' = 4 gives rows 2, 3 and 4, and row 1 is treated as the header.
            Do While i < xs
                processThread.Show("Converting Ledger as XML in row of " & i & " out of " & xs & "...Please Wait")
                i = i + 1
                ' Column layout: 1 existing name, 2 new name, 3 parent group, 4 opening balance, 5
                ' Dr/Cr, 6 alias, 7 GSTIN, 8 registration type, 9 cost-centre flag, 10-13 address
                ' lines, 14 country, 15 state, 16 pincode, 17-23 contact details, 24-28 tax
                ' numbers and dealer type, 29-30 HSN, 31-34 IGST, CGST, SGST and cess rates.
                Ledger = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 2).Value)
                head = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Value)
                Group = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 3).Value)
                ' An empty cell converts to 0. Text that is not a number throws to the outer
                ' Catch, which abandons the whole run.
                Openig = CDbl(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 4).Value)
                Drcr = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 5).Value)
                aliases = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 6).Value)
                gst_no = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 7).Value)
                gst_gst_itcn = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 8).Value)
                aep = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 9).value)
                Add1 = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 10).Value)
                add2 = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 11).Value)
                Add3 = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 12).Value)
                Add4 = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 13).Value)
                cntry = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 14).Value)
                st = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 15).Value)
                pc = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 16).Value)
                cntct = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 17).Value)
                phone = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 18).Value)
                mobile = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 19).Value)
                fx = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 20).Value)
                mail = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 21).Value)
                cnt_pl = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 22).Value)
                web = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 23).Value)
                it_no = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 24).Value)
                vc = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 25).Value)
                uvat = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 26).Value)
                ts_no = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 27).Value)
                gst_type = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 28).Value)
                hsn_mas = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 29).Value)
                hsn = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 30).Value)
                igst = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 31).Value)
                cgst = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 32).Value)
                sgst = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 33).Value)
                cess = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 34).Value)
                Try
                    ' A value that is already negative is kept as is. A positive value is negated
                    ' only for "Dr", in any case. For example, 500 with "Dr" gives -500, -500 with
                    ' "Dr" stays -500, and 500 with "Cr" stays 500.
                    If Openig.ToString.Contains("-") Then

                    Else
                        ' An empty Dr/Cr cell leaves Drcr as Nothing, so ToLower throws and the
                        ' empty Catch swallows it. The balance then stays positive, just as with
                        ' "Cr" or any other text.
                        If Drcr.ToLower = "dr" Then
                            Openig = -Openig
                        ElseIf Drcr.ToLower = "cr" Or Drcr = "" Then
                            Openig = Openig
                        End If

                    End If

                Catch ex As Exception

                End Try


                ' head, from column 1, goes into the NAME attribute of the Alter action, while
                ' Ledger, from column 2, fills the NAME elements below.
                xmldata = xmldata & "<TALLYMESSAGE xmlns:UDF=""TallyUDF"">" & vbNewLine
                xmldata = xmldata & "<LEDGER NAME=""" & head & """ ACTION=""Alter"">" & vbNewLine
                xmldata = xmldata & "<NAME>" & Ledger & "</NAME>" & vbNewLine
                xmldata = xmldata & "<GSTAPPLICABLE>&#4; Applicable</GSTAPPLICABLE>" & vbNewLine
                xmldata = xmldata & "<GSTTYPEOFSUPPLY>Goods</GSTTYPEOFSUPPLY>" & vbNewLine
                xmldata = xmldata & "<EXCISEAPPLICABILITY>&#4; Applicable</EXCISEAPPLICABILITY>" & vbNewLine
                ' VB string comparison treats Nothing as equal to "", so empty cells are skipped
                ' here and in every optional tag below. Cell text is inserted without escaping.
                If Add1 <> "" Or add2 <> "" Or Add3 <> "" Or Add4 <> "" Then
                    xmldata = xmldata & "<ADDRESS.LIST TYPE=""STRING"">" & vbNewLine
                    If Add1 <> "" Then xmldata = xmldata & "<ADDRESS>" & Add1 & "</ADDRESS>" & vbNewLine
                    If add2 <> "" Then xmldata = xmldata & "<ADDRESS>" & add2 & "</ADDRESS>" & vbNewLine
                    If Add3 <> "" Then xmldata = xmldata & "<ADDRESS>" & Add3 & "</ADDRESS>" & vbNewLine
                    If Add4 <> "" Then xmldata = xmldata & "<ADDRESS>" & Add4 & "</ADDRESS>" & vbNewLine
                    xmldata = xmldata & "</ADDRESS.LIST>" & vbNewLine
                End If
                If st <> "" Then xmldata = xmldata & "<STATENAME>" & st & "</STATENAME>" & vbNewLine
                If web <> "" Then xmldata = xmldata & "<WEBSITE>" & web & "</WEBSITE>" & vbNewLine
                If pc <> "" Then xmldata = xmldata & "<PINCODE>" & pc & "</PINCODE>" & vbNewLine
                If cntct <> "" Then xmldata = xmldata & "<LEDGERCONTACT>" & cntct & "</LEDGERCONTACT>" & vbNewLine
                If phone <> "" Then xmldata = xmldata & "<LEDGERPHONE>" & phone & "</LEDGERPHONE>" & vbNewLine
                If fx <> "" Then xmldata = xmldata & "<LEDGERFAX>" & fx & "</LEDGERFAX>" & vbNewLine
                If mobile <> "" Then xmldata = xmldata & "<LEDGERMOBILE>" & mobile & "</LEDGERMOBILE>" & vbNewLine
                If mail <> "" Then xmldata = xmldata & "<EMAIL>" & mail & "</EMAIL>" & vbNewLine
                If it_no <> "" Then xmldata = xmldata & "<INCOMETAXNUMBER >" & it_no & "</INCOMETAXNUMBER>" & vbNewLine
                If ts_no <> "" Then xmldata = xmldata & "<INTERSTATESTNUMBER>" & ts_no & "</INTERSTATESTNUMBER>" & vbNewLine
                If uvat <> "" Then xmldata = xmldata & "<VATTINNUMBER>" & uvat & "</VATTINNUMBER>" & vbNewLine
                ' The country is written twice, here and as COUNTRYOFRESIDENCE further down; the
                ' state is likewise written as both STATENAME and LEDSTATENAME.
                If cntry <> "" Then xmldata = xmldata & "<COUNTRYNAME>" & cntry & "</COUNTRYNAME>" & vbNewLine
                If gst_gst_itcn <> "" Then xmldata = xmldata & "<GSTREGISTRATIONTYPE>" & gst_gst_itcn & "</GSTREGISTRATIONTYPE>" & vbNewLine
                If gst_type <> "" Then xmldata = xmldata & "<VATDEALERTYPE>" & gst_type & "</VATDEALERTYPE>" & vbNewLine
                ' A GST details block is written only when column 30 holds an HSN code; column 29
                ' is optional inside it. All four rate heads are always written, each with a
                ' GSTRATE only if its column is filled. The heads take their rates from CGST (32),
                ' SGST (33), IGST (31) and cess (34), in that order.
                If hsn <> "" Then
                    xmldata = xmldata & "<GSTDETAILS.LIST>" & vbNewLine
                    xmldata = xmldata & "<APPLICABLEFROM>20210907</APPLICABLEFROM>" & vbNewLine
                    xmldata = xmldata & "<CALCULATIONTYPE>On Value</CALCULATIONTYPE>" & vbNewLine
                    If hsn <> "" Then xmldata = xmldata & "<HSNCODE>" & hsn & "</HSNCODE>" & vbNewLine
                    If hsn_mas <> "" Then xmldata = xmldata & "<HSN>" & hsn_mas & "</HSN>" & vbNewLine
                    xmldata = xmldata & "<TAXABILITY>Taxable</TAXABILITY>" & vbNewLine
                    xmldata = xmldata & "<ISREVERSECHARGEAPPLICABLE>No</ISREVERSECHARGEAPPLICABLE>" & vbNewLine
                    xmldata = xmldata & "<ISNONGSTGOODS>No</ISNONGSTGOODS>" & vbNewLine
                    xmldata = xmldata & "<GSTINELIGIBLEITC>No</GSTINELIGIBLEITC>" & vbNewLine
                    xmldata = xmldata & "<INCLUDEEXPFORSLABCALC>No</INCLUDEEXPFORSLABCALC>" & vbNewLine
                    xmldata = xmldata & "<STATEWISEDETAILS.LIST>" & vbNewLine
                    xmldata = xmldata & "<STATENAME>&#4; Any</STATENAME>" & vbNewLine
                    xmldata = xmldata & "<RATEDETAILS.LIST>" & vbNewLine
                    xmldata = xmldata & "<GSTRATEDUTYHEAD>Central Tax</GSTRATEDUTYHEAD>" & vbNewLine
                    xmldata = xmldata & "<GSTRATEVALUATIONTYPE>Based on Value</GSTRATEVALUATIONTYPE>" & vbNewLine
                    If cgst <> "" Then xmldata = xmldata & "<GSTRATE>" & cgst & "</GSTRATE>" & vbNewLine
                    xmldata = xmldata & "</RATEDETAILS.LIST>" & vbNewLine
                    xmldata = xmldata & "<RATEDETAILS.LIST>" & vbNewLine
                    xmldata = xmldata & "<GSTRATEDUTYHEAD>State Tax</GSTRATEDUTYHEAD>" & vbNewLine
                    xmldata = xmldata & "<GSTRATEVALUATIONTYPE>Based on Value</GSTRATEVALUATIONTYPE>" & vbNewLine
                    If sgst <> "" Then xmldata = xmldata & "<GSTRATE>" & sgst & "</GSTRATE>" & vbNewLine
                    xmldata = xmldata & "</RATEDETAILS.LIST>" & vbNewLine
                    xmldata = xmldata & "<RATEDETAILS.LIST>" & vbNewLine
                    xmldata = xmldata & "<GSTRATEDUTYHEAD>Integrated Tax</GSTRATEDUTYHEAD>" & vbNewLine
                    xmldata = xmldata & "<GSTRATEVALUATIONTYPE>Based on Value</GSTRATEVALUATIONTYPE>" & vbNewLine
                    If igst <> "" Then xmldata = xmldata & "<GSTRATE>" & igst & "</GSTRATE>" & vbNewLine
                    xmldata = xmldata & "</RATEDETAILS.LIST>" & vbNewLine
                    xmldata = xmldata & "<RATEDETAILS.LIST>" & vbNewLine
                    xmldata = xmldata & "<GSTRATEDUTYHEAD>Cess</GSTRATEDUTYHEAD>" & vbNewLine
                    xmldata = xmldata & "<GSTRATEVALUATIONTYPE>Based on Value</GSTRATEVALUATIONTYPE>" & vbNewLine
                    If cess <> "" Then xmldata = xmldata & "<GSTRATE>" & cess & "</GSTRATE>" & vbNewLine
                    xmldata = xmldata & "</RATEDETAILS.LIST>" & vbNewLine
                    xmldata = xmldata & "</STATEWISEDETAILS.LIST>" & vbNewLine
                    xmldata = xmldata & "</GSTDETAILS.LIST>" & vbNewLine
                End If
                If cntry <> "" Then xmldata = xmldata & "<COUNTRYOFRESIDENCE>" & cntry & "</COUNTRYOFRESIDENCE>" & vbNewLine

                If cnt_pl <> "" Then xmldata = xmldata & "<EMAILCC>" & cnt_pl & "</EMAILCC>" & vbNewLine

                If gst_no <> "" Then xmldata = xmldata & "<PARTYGSTIN>" & gst_no & "</PARTYGSTIN>" & vbNewLine
                If vc <> "" Then xmldata = xmldata & "<REGISTRATIONNUMBER>" & vc & "</REGISTRATIONNUMBER>" & vbNewLine


                If st <> "" Then xmldata = xmldata & "<LEDSTATENAME>" & st & "</LEDSTATENAME>" & vbNewLine

                ' Openig is turned into text with the current culture's number format, and the
                ' element keeps a trailing space before its closing tag.
                xmldata = xmldata & "<OPENINGBALANCE>" & Openig & " </OPENINGBALANCE>" & vbNewLine
                ' The first NAME holds the new ledger name with a leading space, and the alias
                ' from column 6 becomes a second NAME only when present.
                xmldata = xmldata & "<NAME.LIST><NAME> " & Ledger & "</NAME>"
                If aliases <> "" Then
                    xmldata = xmldata & "<NAME>" & aliases & "</NAME>" & vbNewLine
                End If
                xmldata = xmldata & "</NAME.LIST>" & vbNewLine
                ' The new ledger name is repeated as the business style, and PARENT is written
                ' even when the group cell is empty.
                xmldata = xmldata & "<PARTYBUSINESSSTYLE>" & Ledger & "</PARTYBUSINESSSTYLE>" & vbNewLine
                xmldata = xmldata & "<PARENT>" & Group & "</PARENT>" & vbNewLine
                If ips <> "" Then xmldata = xmldata & "<ISBILLWISEON>" & ips & "</ISBILLWISEON>" & vbNewLine
                ' Column 9 is copied verbatim as the cost-centre flag, so the cell must already
                ' hold a value Tally accepts.
                If aep <> "" Then xmldata = xmldata & "<ISCOSTCENTRESON>" & aep & "</ISCOSTCENTRESON>" & vbNewLine
                xmldata = xmldata & "</LEDGER>" & vbNewLine
                xmldata = xmldata & "</TALLYMESSAGE>" & vbNewLine
                ' The progress window is closed at the end of every row and reopened with a new
                ' message at the start of the next.
                processThread.Close()
            Loop
            xmldata = xmldata & "</DATA>" & vbNewLine
            xmldata = xmldata & "</BODY>" & vbNewLine
            xmldata = xmldata & "</ENVELOPE>"


            ' The file name is stamped to the second, so a second run within the same second finds
            ' the file, writes nothing and only reports it. exitStatus becomes True only after a
            ' file has been written.
            If rb_XML.Checked = True Or AsXMlData = True Then
                Dim fileName As String = savePAth & "\Ledgers_" & Date.Now.ToString("dd_MMM_yyyy_HH_mm_ss") & ".xml"
                If Not File.Exists(fileName) Then
                    System.IO.File.WriteAllText(fileName, xmldata)
                    EndPrb()
                    ' When all is set the confirmation uses Frm_MessageBox; otherwise a plain
                    ' MessageBox is shown.
                    If all = True Then
                        Dim frm As New Frm_MessageBox
                        frm.Text = "Ledgers"
                        frm.lbl_Message.Text = "Ledgers are converted to xml format"
                        frm.ShowDialog()
                        exitStatus = True
                    Else
                        MessageBox.Show("Ledgers are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        exitStatus = True
                    End If
                Else
                    EndPrb()
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If

            Else
                ' The whole envelope is passed in one call; this path leaves exitStatus unchanged.
                TallyPushData(xmldata)

            End If
            If Not xs = "0" Then
                If exitStatus = True Then
                End If
            End If
            undo_change_symbol()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            ' When all is True, screen updating and alerts are left off; otherwise they are
            ' restored here.
            If all = True Then
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Else
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End If
            Try

                ' Column AI is the first one past the 34 columns read. The selection is extended
                ' to the right with End(xlToRight) and deleted with a left shift, and any error is
                ' swallowed so the form still closes.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("AI:AI").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch
            End Try
            ' The form closes after every outcome of the output step, including the
            ' file-already-exists case.
            Me.Close()
        Catch ex As Exception
            ' The Catch repeats the normal cleanup without producing any output, so an exception
            ' on any row discards all the rows built before it.
            EndPrb()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            undo_change_symbol()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            If all = True Then
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Else
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End If

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("AI:AI").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch
            End Try
            Me.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Creates one ledger per sheet row. The create template is the alter template of UpdateLedger
    ''' without its "New Ledger Name" column: name in column 1, parent group in 2, opening balance
    ''' and Dr/Cr in 3 and 4, then the same fields as UpdateLedger reads from its column 6 onward.
    ''' The envelope is saved or pushed as UpdateLedger does.
    ''' </summary>
    Private Sub createLedger()
        Try
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(actSheet).Activate()
            processThread.Show("Creating Ledgers...Please wait.")
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' A count of 1 or less means at most a header row. Unlike UpdateLedger, this exit
            ' closes the progress window with EndPrb before the message.
            Dim xs As Integer = CType(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count, Integer)
            If xs <= 1 Then
                EndPrb()
                MessageBox.Show("No Records to import in tally.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
            ' A StringBuilder collects the same envelope header that UpdateLedger builds by string
            ' concatenation.
            Dim xmldata As New System.Text.StringBuilder
            xmldata.Append("<ENVELOPE>" & vbNewLine & "<HEADER>" & vbNewLine & "<VERSION>1</VERSION>" & vbNewLine)
            xmldata.Append("<TALLYREQUEST>Import</TALLYREQUEST>" & vbNewLine & "<TYPE>Data</TYPE>" & vbNewLine & "<ID>All Masters</ID>" & vbNewLine)
            xmldata.Append("</HEADER>" & vbNewLine & "<BODY>" & vbNewLine & "<DESC>" & vbNewLine & "<STATICVARIABLES>" & vbNewLine)
            xmldata.Append("<IMPORTDUPS>@@DupIgnoreCombine</IMPORTDUPS>" & vbNewLine & "</STATICVARIABLES>" & vbNewLine & "</DESC>" & vbNewLine & "<DATA>" & vbNewLine)
            ' undo_change_symbol runs right after the loop, before the file is written or pushed.
            ' The Catch calls it again inside its own Try, so a failure there cannot escape the
            ' handler.
            change_symbol()
            ' Cell k of the alter layout (3 to 34) is read from column k - 1 here.
            Dim v(34) As String
            ' Rows 2 to xs are processed, so xs = 4 covers rows 2, 3 and 4. A row with an empty
            ' name in column 1 is skipped without any message.
            For i As Integer = 2 To xs
                processThread.Show("Converting Ledger as XML in row of " & i & " out of " & xs & "...Please Wait")
                Dim Ledger As String = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Value)
                If Ledger = "" Then Continue For
                For k As Integer = 3 To 34
                    v(k) = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, k - 1).Value)
                Next
                Dim Openig As Double = 0
                ' IsNumeric keeps text or an empty cell from throwing; such a balance becomes 0.
                ' Only a positive balance marked "dr" is negated, so 200 with "Dr" gives -200,
                ' while -200 with "Dr" stays -200.
                If IsNumeric(v(4)) Then Openig = CDbl(v(4))
                If Openig > 0 AndAlso LCase(v(5)) = "dr" Then Openig = -Openig

                xmldata.Append("<TALLYMESSAGE xmlns:UDF=""TallyUDF"">" & vbNewLine)
                ' Column 1 supplies both the NAME attribute and the first NAME element; the alias
                ' in v(6) comes from column 5.
                xmldata.Append("<LEDGER NAME=""" & Ledger & """ ACTION=""Create"">" & vbNewLine)
                xmldata.Append("<NAME.LIST><NAME>" & Ledger & "</NAME>")
                If v(6) <> "" Then xmldata.Append("<NAME>" & v(6) & "</NAME>")
                xmldata.Append("</NAME.LIST>" & vbNewLine)
                ' v(3), read from column 2, is the parent group and is written even when empty.
                xmldata.Append("<PARENT>" & v(3) & "</PARENT>" & vbNewLine)
                If v(10) <> "" Or v(11) <> "" Or v(12) <> "" Or v(13) <> "" Then
                    xmldata.Append("<ADDRESS.LIST TYPE=""STRING"">" & vbNewLine)
                    For k As Integer = 10 To 13
                        If v(k) <> "" Then xmldata.Append("<ADDRESS>" & v(k) & "</ADDRESS>" & vbNewLine)
                    Next
                    xmldata.Append("</ADDRESS.LIST>" & vbNewLine)
                End If
                ' tags(k - 7) names the element for v(k). For example, k = 7 writes PARTYGSTIN
                ' from column 6, and k = 24 writes INCOMETAXNUMBER from column 23. The four empty
                ' names at positions 3 to 6 skip the address values already written above. The
                ' array must keep 22 entries, or k = 28 indexes past its end and the run falls
                ' into the Catch.
                Dim tags() As String = {"PARTYGSTIN", "GSTREGISTRATIONTYPE", "ISCOSTCENTRESON", "", "", "", "", "COUNTRYNAME", "STATENAME", "PINCODE",
                    "LEDGERCONTACT", "LEDGERPHONE", "LEDGERMOBILE", "LEDGERFAX", "EMAIL", "EMAILCC", "WEBSITE", "INCOMETAXNUMBER", "REGISTRATIONNUMBER",
                    "VATTINNUMBER", "INTERSTATESTNUMBER", "VATDEALERTYPE"}
                For k As Integer = 7 To 28
                    If tags(k - 7) <> "" AndAlso v(k) <> "" Then xmldata.Append("<" & tags(k - 7) & ">" & v(k) & "</" & tags(k - 7) & ">" & vbNewLine)
                Next
                ' Country and state are written a second time, as UpdateLedger does.
                If v(14) <> "" Then xmldata.Append("<COUNTRYOFRESIDENCE>" & v(14) & "</COUNTRYOFRESIDENCE>" & vbNewLine)
                If v(15) <> "" Then xmldata.Append("<LEDSTATENAME>" & v(15) & "</LEDSTATENAME>" & vbNewLine)
                ' The GST block depends on v(30) as in UpdateLedger, but it writes fewer fixed
                ' flags. The heads come in the order Integrated, Central, State, Cess and take
                ' v(31 + k): k = 0 reads the IGST rate v(31) and k = 1 the CGST rate v(32), so the
                ' column-to-head mapping matches UpdateLedger.
                If v(30) <> "" Then
                    xmldata.Append("<GSTDETAILS.LIST>" & vbNewLine & "<APPLICABLEFROM>20210907</APPLICABLEFROM>" & vbNewLine & "<CALCULATIONTYPE>On Value</CALCULATIONTYPE>" & vbNewLine)
                    xmldata.Append("<HSNCODE>" & v(30) & "</HSNCODE>" & vbNewLine)
                    If v(29) <> "" Then xmldata.Append("<HSN>" & v(29) & "</HSN>" & vbNewLine)
                    xmldata.Append("<TAXABILITY>Taxable</TAXABILITY>" & vbNewLine & "<STATEWISEDETAILS.LIST>" & vbNewLine & "<STATENAME>&#4; Any</STATENAME>" & vbNewLine)
                    Dim heads() As String = {"Integrated Tax", "Central Tax", "State Tax", "Cess"}
                    For k As Integer = 0 To 3
                        xmldata.Append("<RATEDETAILS.LIST>" & vbNewLine & "<GSTRATEDUTYHEAD>" & heads(k) & "</GSTRATEDUTYHEAD>" & vbNewLine & "<GSTRATEVALUATIONTYPE>Based on Value</GSTRATEVALUATIONTYPE>" & vbNewLine)
                        If v(31 + k) <> "" Then xmldata.Append("<GSTRATE>" & v(31 + k) & "</GSTRATE>" & vbNewLine)
                        xmldata.Append("</RATEDETAILS.LIST>" & vbNewLine)
                    Next
                    xmldata.Append("</STATEWISEDETAILS.LIST>" & vbNewLine & "</GSTDETAILS.LIST>" & vbNewLine)
                End If
                ' The opening balance comes last and has no trailing space; it is formatted with
                ' the current culture.
                xmldata.Append("<OPENINGBALANCE>" & Openig & "</OPENINGBALANCE>" & vbNewLine)
                xmldata.Append("</LEDGER>" & vbNewLine & "</TALLYMESSAGE>" & vbNewLine)
            Next
            xmldata.Append("</DATA>" & vbNewLine & "</BODY>" & vbNewLine & "</ENVELOPE>")
            undo_change_symbol()

            If rb_XML.Checked = True Or AsXMlData = True Then
                ' The folder is savePAth when AsXMlData is set and the folder text box otherwise,
                ' whereas UpdateLedger always uses savePAth.
                Dim fileName As String = If(AsXMlData, savePAth, txt_FolderPath.Text) & "\Ledgers_" & Date.Now.ToString("dd_MMM_yyyy_HH_mm_ss") & ".xml"
                If Not File.Exists(fileName) Then
                    System.IO.File.WriteAllText(fileName, xmldata.ToString)
                    EndPrb()
                    If all = True Then
                        Dim frm As New Frm_MessageBox
                        frm.Text = "Ledgers"
                        frm.lbl_Message.Text = "Ledgers are converted to xml format"
                        frm.ShowDialog()
                    Else
                        MessageBox.Show("Ledgers are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    End If
                    ' Set after either confirmation, and only when the file was written.
                    exitStatus = True
                Else
                    EndPrb()
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If
            Else
                TallyPushData(xmldata.ToString)
            End If
        Catch ex As Exception
            EndPrb()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Try
                undo_change_symbol()
            Catch ex1 As Exception
            End Try
        End Try
        ' Runs after both the success path and the Catch. Unlike UpdateLedger, this method neither
        ' deletes columns from AI nor closes the form, and it restores screen updating and alerts
        ' only when all is False.
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
        If all = False Then
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End If
    End Sub

End Class
